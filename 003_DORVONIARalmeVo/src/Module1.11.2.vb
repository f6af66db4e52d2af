' Builds the INI-style configuration text for one controller unit, writes it to that unit's
' CONTROL<n>.CFG file and can push the settings on to the DLL. BuildCfgInfo first writes a
' [CONTROLLER] section from UnitIni(Unit), then fills a fixed array of sixteen loop slots in a set
' order: agitation, temperature, optional pumps, optional pH and DO, then gas loops picked by TMFC
' count, module flags and gas-mix mode, and finally user loops. A running counter Cnt hands each
' active loop the next free slot, and unused slots stay inactive "None" loops. Cascade adjustments
' are then applied to loops found by their recorded slot numbers. The text is saved, backups and
' the sterilization sequence file are handled, and when ActivateChgs is True the unit ini and all
' sixteen slots are sent to the DLL.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Partial Module Module1

#Region "BuildSerialInfo"
    '   02 Nov 06

    Public Function BuildCfgInfo(ByVal Unit As Integer, ByVal ActivateChgs As Boolean, ByVal fProg As frmProgress) As String
        ' Creates a string of INI file info for a CONTROLn.CFG file
        Dim uLoop As clsLoopConfig
        ' Sixteen slots, indexed 0 to 15; every slot is created and written out later, whether or
        ' not a loop is assigned to it.
        Dim LoopArray(15) As clsLoopConfig
        Dim AgitLp As clsLoopConfig
        Dim TempLp As clsLoopConfig
        Dim pHLp As clsLoopConfig
        Dim DOLp As clsLoopConfig
        Dim Pump1Lp As clsLoopConfig
        Dim Pump2Lp As clsLoopConfig
        Dim Pump3Lp As clsLoopConfig
        Dim AirLp As clsLoopConfig
        Dim OxyLp As clsLoopConfig
        Dim N2Lp As clsLoopConfig
        Dim GasFloLp As clsLoopConfig
        Dim NH3Lp As clsLoopConfig
        Dim CO2FloLp As clsLoopConfig
        Dim O2FloLp As clsLoopConfig
        Dim AirFloLp As clsLoopConfig
        Dim N2FloLp As clsLoopConfig
        Dim Gas1FloLp As clsLoopConfig
        Dim NH3FloLp As clsLoopConfig
        Dim TraceFloLp As clsLoopConfig
        Dim Gas4FloLp As clsLoopConfig
        Dim UnitCfgInfo As String
        Dim Cnt As Integer
        Dim CO2LoopNumber As Integer
        Dim GasFloLoopNumber As Integer
        Dim AgitLoopNumber As Integer
        Dim CascLoopNumber As Integer
        Dim pHLoopNumber As Integer
        Dim DOLoopNumber As Integer
        Dim NH3LoopNumber As Integer
        Dim N2LoopNumber As Integer
        Dim O2LoopNumber As Integer
        Dim AirLoopNumber As Integer
        Dim ListCnt As Integer
        ' Reused as a general Single scratch value for the mix flow clamp rather than holding a
        ' calibration coefficient.
        Dim CalCoeff As Single
        Dim CalString As String
        Dim OffsetString As String
        Dim StdString As String
        Dim SterFileName As String     ' Nov 02 06
        Dim UnitFileName As String
        Dim SsIndex As Integer
        Dim TmfcStr As String
        Dim TmfcIndex As Integer
        ' Holds the hardware module checked before the pH and DO loops are configured.
        Dim UnitObj As B310CTRL.clsB310HdwModule

        ' -1 marks a loop kind that was not placed in any slot; the cascade and control-mode
        ' adjustments near the end test these numbers before indexing LoopArray, so each must stay
        ' -1 unless its loop is really configured.
        AgitLoopNumber = -1
        CO2LoopNumber = -1
        CascLoopNumber = -1
        pHLoopNumber = -1
        DOLoopNumber = -1
        NH3LoopNumber = -1
        N2LoopNumber = -1
        O2LoopNumber = -1
        AirLoopNumber = -1
        GasFloLoopNumber = -1
        ' Any exception in the build jumps to the Catch below, which skips the file save and the
        ' DLL transfer that come after the failing step.
        Try
            ' The [CONTROLLER] section is built first because every key appended before the first
            ' "[00]" header belongs to that section, including LastLoopNumber, which is appended
            ' just before the loop sections.
            UnitCfgInfo = "[CONTROLLER]" & vbNewLine
            UnitCfgInfo = UnitCfgInfo & "Revision=" & UnitIni(Unit).CfgFileRev & vbNewLine '$Revision for DLL
            UnitCfgInfo = UnitCfgInfo & "UnitType=" & UnitIni(Unit).UnitType & vbNewLine
            UnitCfgInfo = UnitCfgInfo & "UnitName=" & UnitIni(Unit).UnitName & vbNewLine
            UnitCfgInfo = UnitCfgInfo & "VesselSize=" & UnitIni(Unit).VesselSize & vbNewLine   '1=0.5L, 2=1.0L, 3=2.8L, 4=5.0L, 5=15L
            UnitCfgInfo = UnitCfgInfo & "ControlMode=" & UnitIni(Unit).ControlMode & vbNewLine
            UnitCfgInfo = UnitCfgInfo & "GasMixMode=" & UnitIni(Unit).GasMixMode & vbNewLine
            UnitCfgInfo = UnitCfgInfo & "AuxpHMode=" & UnitIni(Unit).AuxpHMode & vbNewLine
            UnitCfgInfo = UnitCfgInfo & "RecipeFile=" & UnitIni(Unit).RecipeFile & vbNewLine
            UnitCfgInfo = UnitCfgInfo & "AFSAddress=" & UnitIni(Unit).AFSAddress & vbNewLine
            UnitCfgInfo = UnitCfgInfo & "ModbusAddress=" & UnitIni(Unit).ModbusAddress & vbNewLine
            ' MixFlow is capped at the TMFC range, and the capped value is also stored back into
            ' UnitIni. For example, MixFlow 25 with TMFCRange 20 writes MixFlow=20 and leaves
            ' UnitIni(Unit).MixFlow at 20 for later readers.
            CalCoeff = UnitIni(Unit).MixFlow                    ' use calcoeff as general purpose single variable
            If CalCoeff > UnitIni(Unit).TMFCRange Then         ' check its not higher than the current tmfc range.
                CalCoeff = UnitIni(Unit).TMFCRange
                UnitIni(Unit).MixFlow = CalCoeff
            End If
            UnitCfgInfo = UnitCfgInfo & "MixFlow=" & CalCoeff & vbNewLine
            UnitCfgInfo = UnitCfgInfo & "GasMixCycleTime=" & UnitIni(Unit).GasMixCycleTime & vbNewLine
            UnitCfgInfo = UnitCfgInfo & "GasMixOffTime=" & UnitIni(Unit).GasMixOffTime & vbNewLine
            ' Emits three keys for each of five TMFC entries. Index 0 is labelled "Ovl" and
            ' indexes 1 to 4 use their number, giving TMFCOvlOffset, TMFC1Offset and so on through
            ' TMFC4CalGain, so the TMFC arrays in UnitIni need at least five elements.
            For TmfcIndex = 0 To 4
                If TmfcIndex = 0 Then
                    TmfcStr = "Ovl"
                Else
                    TmfcStr = CStr(TmfcIndex)
                End If
                UnitCfgInfo = UnitCfgInfo & "TMFC" & TmfcStr & "Offset=" & UnitIni(Unit).TMFCOffset(TmfcIndex) & vbNewLine
                UnitCfgInfo = UnitCfgInfo & "TMFC" & TmfcStr & "ZeroStd=" & UnitIni(Unit).TMFCZeroStd(TmfcIndex) & vbNewLine
                UnitCfgInfo = UnitCfgInfo & "TMFC" & TmfcStr & "CalGain=" & UnitIni(Unit).TMFCCalGain(TmfcIndex) & vbNewLine
            Next TmfcIndex
            UnitCfgInfo = UnitCfgInfo & "SSpHPort=" & UnitIni(Unit).SSpHPort & vbNewLine
            UnitCfgInfo = UnitCfgInfo & "SSDOPort=" & UnitIni(Unit).SSDOPort & vbNewLine
            UnitCfgInfo = UnitCfgInfo & "OITLocked=" & UnitIni(Unit).OITLocked & vbNewLine
            UnitCfgInfo = UnitCfgInfo & "TMFCModule=" & UnitIni(Unit).TMFCMod & vbNewLine
            UnitCfgInfo = UnitCfgInfo & "PumpsModule=" & UnitIni(Unit).PumpsMod & vbNewLine
            UnitCfgInfo = UnitCfgInfo & "FoamModule=" & UnitIni(Unit).FoamMod & vbNewLine
            UnitCfgInfo = UnitCfgInfo & "GasMixModule=" & UnitIni(Unit).GasMixMod & vbNewLine
            UnitCfgInfo = UnitCfgInfo & "pHDOModule=" & UnitIni(Unit).pHDOMod & vbNewLine
            UnitCfgInfo = UnitCfgInfo & "DOAgitCascLinearity=" & UnitIni(Unit).DOAgitCascLin & vbNewLine

            ' write Loop parameters to this CFG data string
            For Cnt = 0 To 15 '  do all loops
                ' Every slot starts as an inactive "None" loop whose LoopNumber equals its index.
                ' The configured loops below overwrite fields on these same objects, and untouched
                ' slots are still written out as inactive sections.
                LoopArray(Cnt) = New clsLoopConfig("None") ' all are inactive here
                LoopArray(Cnt).LoopNumber = Cnt ' zero index
            Next Cnt
            ' Cnt is the next free slot. Each configured loop takes LoopArray(Cnt), sets DispNum
            ' to Cnt + 1 and then advances Cnt, so slot order follows the order of the blocks
            ' below.
            Cnt = 0
            Dim CellLine As Boolean
            ' This is an exact, case-sensitive string match. A cell culture unit gets the narrower
            ' agitation limits, and Not CellLine is passed to GetDefGain for the temperature, pH
            ' and DO gains.
            If UnitIni(Unit).ControlMode = "Cell Culture" Then 'June 21 2012
                CellLine = True
            Else
                CellLine = False 'June 21 2012
            End If
            ' Each configured loop adds one step to the progress bar, so the bar's maximum has to
            ' allow for the largest loop count the options can produce.
            fProg.pbProgress.Value += 1 '1


            '...................Agitation loop
            AgitLoopNumber = Cnt
            ' Agitation always takes slot 0 because Cnt is still 0 here and no condition guards
            ' this block, so AgitLoopNumber is 0 whenever the later DO cascade block uses it.
            AgitLp = LoopArray(Cnt)      'Ajitation
            With AgitLp         '
                .LpName = "Agit"
                .Units = "RPM"
                ' The displayed loop number is one-based, so slot 0 shows as loop 1 and slot 15 as
                ' loop 16.
                .DispNum = Cnt + 1    ' loops displayed number 1 to 16
                .Active = 1
                .FilterBand = 15
                .FilterGain = 0.1
                .InputOffset = 0
                .ZeroStandard = 0
                .DecimalPlaces = 0
                .ControlMode = 0                            ' manual
                .InputModule = 0
                .InputDevice = 1
                .InputType = 2                              ' RPM
                .LoopType = 1                               ' LPT_PURE_SIGNAL
                .OutputAction = 0                           ' OAT_DIRECT
                .OutputModuleA = 0
                .OutputADevice = 0                          ' AFA
                .OutputMult = 100
                .OutputTypeA = 1                            ' CONTINUOUS 4 - 20mA
                ' The boost values and the span gain are read from the database for the agitation
                ' slot. Either branch below then sets CalSpanGain to 0.12, and that is the value
                ' that gets written.
                .AgitBoostInc = CSng(GetDBValue(Unit, AgitLoopNumber, "AgitBoostInc"))
                .AgitBoostStart = CSng(GetDBValue(Unit, AgitLoopNumber, "AgitBoostStart"))
                .CalSpanGain = CSng(GetDBValue(Unit, AgitLoopNumber, "CalSpanGain"))

                If CellLine = True Then 'June 21 2012
                    .NormConst = 1200
                    .SetpointLowLimit = 25
                    .SetpointHighLimit = 200
                    .ABSHigh = 200
                    .Setpoint = 25
                    .DisplayLowLimit = 0
                    .DisplayHighLimit = 200
                    .TrendLow = 0
                    .TrendHigh = 200
                    .CalSpanGain = 0.12
                    .PGain = 0.02
                    .IGain = 5.5
                Else
                    .NormConst = 1200
                    .SetpointLowLimit = 50
                    .SetpointHighLimit = 1200
                    .ABSHigh = 1200
                    .Setpoint = 50
                    .DisplayLowLimit = 0
                    .DisplayHighLimit = 1200
                    .TrendLow = 0
                    .TrendHigh = 1200
                    .CalSpanGain = 0.12
                    .PGain = 0.01
                    .IGain = 6
                End If
                .DGain = 0
                ' The alarm settings come from the existing goLoops entry for this unit and slot.
                ' CInt turns a Boolean True into -1 and False into 0, so the flags are written as
                ' -1 or 0.
                .ABSAudible = CInt(goLoops(Unit, AgitLoopNumber).ABSAudible)
                .ABSEnable = CInt(goLoops(Unit, AgitLoopNumber).ABSEnable)
                .ABSLow = goLoops(Unit, AgitLoopNumber).ABSLowLimit
                .DEVAudible = CInt(goLoops(Unit, AgitLoopNumber).DEVAudible)
                .DEVEnable = CInt(goLoops(Unit, AgitLoopNumber).DEVEnable)
                .DEVHigh = goLoops(Unit, AgitLoopNumber).DEVHighLimit
                .DEVLow = goLoops(Unit, AgitLoopNumber).DEVLowLimit
            End With

            '...................Temp loop
            Cnt = Cnt + 1         'increment loop number
            ' Temperature always takes slot 1. Its calibration and alarm values are read from
            ' goLoops at the same slot index, so they follow the slot number rather than the loop
            ' name.
            fProg.pbProgress.Value += 1 '2

            TempLp = LoopArray(Cnt)      'Temp
            With TempLp        '
                .LpName = "Temp"
                .Units = "DegC"
                .DispNum = Cnt + 1    ' loops displayed number 1 to 16
                .Active = 1
                .DecimalPlaces = 1
                .ControlMode = 0                            ' manual
                .CalSpanGain = goLoops(Unit, Cnt).CalSpanGain
                .InputOffset = goLoops(Unit, Cnt).InputOffset
                .ZeroStandard = goLoops(Unit, Cnt).ZeroStandard
                .InputModule = 0
                .InputDevice = 0
                .InputType = 1                               ' TEMP
                .LoopType = 0                               ' LPT_PROPORTIONAL
                .OutputAction = 4                           ' OAT_TRI_STATE
                .OutputModuleA = 0
                .OutputADevice = 2                          ' heat
                ' The cooling output depends on the system type: "Alpha" systems drive device 3 on
                ' module 0, and all others drive device 8 on module 4.
                If gSystemType = "Alpha" Then
                    .OutputModuleB = 0
                    .OutputBDevice = 3                          ' cool
                Else
                    .OutputModuleB = 4
                    .OutputBDevice = 8                          ' cool (chill)
                End If
                .OutputMult = 100
                .OutputTypeA = 2                            ' 4 - 20mA
                .OutputTypeB = 2                            ' 4 - 20mA
                .PWMPeriod = 10000
                .NormConst = 100
                .SetpointLowLimit = 4
                .SetpointHighLimit = 70
                ' Vessel size 3 lowers the temperature setpoint ceiling from 70 to 65; every other
                ' size keeps 70.
                If UnitIni(Unit).VesselSize = 3 Then .SetpointHighLimit = 65
                .Setpoint = 37
                .DisplayLowLimit = 0
                .DisplayHighLimit = 100
                .TrendLow = 0
                .TrendHigh = 80
                .DGain = 0
                ' The default gains are looked up by unit type, a fermentation flag (Not
                ' CellLine), a loop kind index (0 here, 3 for pH, 4 for DO), vessel size and the
                ' gain name.
                .PGain = GetDefGain(UnitIni(Unit).UnitType, Not CellLine, 0, UnitIni(Unit).VesselSize, "PGain")
                .IGain = GetDefGain(UnitIni(Unit).UnitType, Not CellLine, 0, UnitIni(Unit).VesselSize, "IGain")
                .ABSAudible = CInt(goLoops(Unit, Cnt).ABSAudible)
                .ABSEnable = CInt(goLoops(Unit, Cnt).ABSEnable)
                .ABSHigh = goLoops(Unit, Cnt).ABSHighLimit
                .ABSLow = goLoops(Unit, Cnt).ABSLowLimit
                .DEVAudible = CInt(goLoops(Unit, Cnt).DEVAudible)
                .DEVEnable = CInt(goLoops(Unit, Cnt).DEVEnable)
                .DEVHigh = goLoops(Unit, Cnt).DEVHighLimit
                .DEVLow = goLoops(Unit, Cnt).DEVLowLimit
            End With             ' LoopArray(Cnt)

            '...................Pump1 loop  '2006-02-16
            Cnt = Cnt + 1        'increment loop number

            ' The slot counter has already moved to 2 before this test. Without a pumps module the
            ' pH loop, if any, starts at slot 2; with one, the three pumps take slots 2, 3 and 4
            ' and the next loop starts at 5.
            If UnitIni(Unit).PumpsMod = 1 Then 'Yes the unit has Pumps module

                fProg.pbProgress.Value += 1 '3
                Pump1Lp = LoopArray(Cnt)      'D
                With Pump1Lp                          ' Pump1
                    .LpName = "Pump1"
                    .Units = "%"
                    .DispNum = Cnt + 1    ' loops displayed number 1 to 16
                    .Active = 1
                    .DecimalPlaces = 1
                    .ControlMode = 0                        ' manual
                    ' The flow rates are read from goLoops at fixed index 2. Pumps always begin at
                    ' slot 2, so this matches Cnt, which the alarm fields below use.
                    .CalFlowRate = goLoops(Unit, 2).PumpCalFlowRate
                    .TotalFlowRate = goLoops(Unit, 2).PumpTotalFlowRate
                    .LoopType = 2                           ' LPT_VARIABLE
                    .OutputAction = 0                       ' OAT_DIRECT
                    ' On "Alpha" systems the three pumps use module 0, devices 4, 5 and 6;
                    ' otherwise they use module 4, devices 0, 1 and 2.
                    If gSystemType = "Alpha" Then
                        .OutputModuleA = 0
                        .OutputADevice = 4                      ' pump
                    Else
                        .OutputModuleA = 4
                        .OutputADevice = 0                      ' pump
                    End If
                    .OutputMult = 100
                    .OutputTypeA = 2                        ' 4 - 20mA
                    .PWMPeriod = 10000
                    .SetpointLowLimit = 0
                    .SetpointHighLimit = 100
                    .Setpoint = 0
                    .DisplayLowLimit = 0
                    .DisplayHighLimit = 100
                    .TrendLow = 0
                    .TrendHigh = 100
                    .ABSAudible = CInt(goLoops(Unit, Cnt).ABSAudible)
                    .ABSEnable = CInt(goLoops(Unit, Cnt).ABSEnable)
                    .ABSHigh = goLoops(Unit, Cnt).ABSHighLimit
                    .ABSLow = goLoops(Unit, Cnt).ABSLowLimit
                    .DEVAudible = CInt(goLoops(Unit, Cnt).DEVAudible)
                    .DEVEnable = CInt(goLoops(Unit, Cnt).DEVEnable)
                    .DEVHigh = goLoops(Unit, Cnt).DEVHighLimit
                    .DEVLow = goLoops(Unit, Cnt).DEVLowLimit
                End With             ' LoopArray(Cnt)

                '...................Pump2 loop  '2006-02-16
                Cnt = Cnt + 1        'increment loop number
                fProg.pbProgress.Value += 1 '4
                Pump2Lp = LoopArray(Cnt)      'D
                With Pump2Lp                          ' Pump2
                    .LpName = "Pump2"
                    .Units = "%"
                    .DispNum = Cnt + 1    ' loops displayed number 1 to 16
                    .Active = 1
                    .DecimalPlaces = 1
                    .ControlMode = 0                        ' manual
                    ' The fixed index 3 equals this pump's slot, as agitation, temperature and
                    ' Pump1 always come before it.
                    .CalFlowRate = goLoops(Unit, 3).PumpCalFlowRate
                    .TotalFlowRate = goLoops(Unit, 3).PumpTotalFlowRate
                    .LoopType = 2                           ' LPT_VARIABLE
                    .OutputAction = 0                       ' OAT_DIRECT
                    If gSystemType = "Alpha" Then
                        .OutputModuleA = 0
                        .OutputADevice = 5                      ' pump
                    Else
                        .OutputModuleA = 4
                        .OutputADevice = 1                      ' pump
                    End If
                    .OutputMult = 100
                    .OutputTypeA = 2                        ' 4 - 20mA
                    .PWMPeriod = 10000
                    .SetpointLowLimit = 0
                    .SetpointHighLimit = 100
                    .Setpoint = 0
                    .DisplayLowLimit = 0
                    .DisplayHighLimit = 100
                    .TrendLow = 0
                    .TrendHigh = 100
                    .ABSAudible = CInt(goLoops(Unit, Cnt).ABSAudible)
                    .ABSEnable = CInt(goLoops(Unit, Cnt).ABSEnable)
                    .ABSHigh = goLoops(Unit, Cnt).ABSHighLimit
                    .ABSLow = goLoops(Unit, Cnt).ABSLowLimit
                    .DEVAudible = CInt(goLoops(Unit, Cnt).DEVAudible)
                    .DEVEnable = CInt(goLoops(Unit, Cnt).DEVEnable)
                    .DEVHigh = goLoops(Unit, Cnt).DEVHighLimit
                    .DEVLow = goLoops(Unit, Cnt).DEVLowLimit
                End With             ' LoopArray(Cnt)
                ' Cnt is advanced right after this loop's With block, so Pump3 is placed in slot
                ' 4.
                Cnt = Cnt + 1        'increment loop number

                '...................Pump3 loop  '2006-02-16
                fProg.pbProgress.Value += 1 '5
                Pump3Lp = LoopArray(Cnt)      'D
                With Pump3Lp                          ' Pump3
                    .LpName = "Pump3"
                    .Units = "%"
                    .DispNum = Cnt + 1    ' loops displayed number 1 to 16
                    .Active = 1
                    .DecimalPlaces = 1
                    .ControlMode = 0                        ' manual
                    ' The fixed index 4 equals this pump's slot (Pump3 is always the fifth loop
                    ' when pumps are present).
                    .CalFlowRate = goLoops(Unit, 4).PumpCalFlowRate
                    .TotalFlowRate = goLoops(Unit, 4).PumpTotalFlowRate
                    .LoopType = 2                           ' LPT_VARIABLE
                    .OutputAction = 0                       ' OAT_DIRECT
                    If gSystemType = "Alpha" Then
                        .OutputModuleA = 0
                        .OutputADevice = 6                      ' pump
                    Else
                        .OutputModuleA = 4
                        .OutputADevice = 2                      ' pump
                    End If
                    .OutputMult = 100
                    .OutputTypeA = 2                        ' 4 - 20mA
                    .PWMPeriod = 10000
                    .SetpointLowLimit = 0
                    .SetpointHighLimit = 100
                    .Setpoint = 0
                    .DisplayLowLimit = 0
                    .DisplayHighLimit = 100
                    .TrendLow = 0
                    .TrendHigh = 100
                    .ABSAudible = CInt(goLoops(Unit, Cnt).ABSAudible)
                    .ABSEnable = CInt(goLoops(Unit, Cnt).ABSEnable)
                    .ABSHigh = goLoops(Unit, Cnt).ABSHighLimit
                    .ABSLow = goLoops(Unit, Cnt).ABSLowLimit
                    .DEVAudible = CInt(goLoops(Unit, Cnt).DEVAudible)
                    .DEVEnable = CInt(goLoops(Unit, Cnt).DEVEnable)
                    .DEVHigh = goLoops(Unit, Cnt).DEVHighLimit
                    .DEVLow = goLoops(Unit, Cnt).DEVLowLimit
                End With             ' LoopArray(Cnt)
                ' After the three pumps Cnt is 5, so a pH loop would go into slot 5.
                Cnt = Cnt + 1        'increment loop number
            End If  ' If UnitIni(Unit).PumpsMod = 1 Then                  'Yes the unit has Pumps module

            '...................pH  loop
            'Yes the unit has a pH/DO module - check to see if pHDO module is actually connected.
            If UnitIni(Unit).pHDOMod = 1 And objController(Unit).HdwModules(1).Active Then
                ' In Visual Basic, And does not short-circuit, so HdwModules(1).Active is read
                ' even when pHDOMod is not 1. The module reference must therefore be available in
                ' both cases.
                fProg.pbProgress.Value += 1 '7
                UnitObj = objController(Unit).HdwModules(1)
                If Not UnitObj Is Nothing Then
                    ' pH and DO are added only together, so when present they occupy two
                    ' consecutive slots, for example 5 and 6 with pumps or 2 and 3 without.
                    pHLoopNumber = Cnt
                    pHLp = LoopArray(Cnt)
                    With pHLp
                        .LpName = "pH"
                        .Units = "pH"
                        .DispNum = Cnt + 1    ' loops displayed number 1 to 16
                        .Active = 1
                        .DecimalPlaces = 2
                        .Primary1 = 1
                        .EnableCalibration = 1
                        ' All three calibration strings are fetched before testing, so the stored
                        ' values are used only when all three are present.
                        CalString = GetCalibrationItem(Unit, "pH", "CalSpanGain")
                        OffsetString = GetCalibrationItem(Unit, "pH", "InputOffset")
                        StdString = GetCalibrationItem(Unit, "pH", "ZeroStandard")
                        ' If any of the three strings is empty, all three defaults are applied and
                        ' saved back. The next build then finds stored values and parses them
                        ' instead of reapplying the defaults.
                        If CalString = "" Or OffsetString = "" Or StdString = "" Then       ' if either is blank then insert defaults from unit#.ini INITDEFAULTS section
                            .CalSpanGain = -0.00175
                            .InputOffset = 5100
                            .ZeroStandard = 7
                            SaveCalibrationValue(Unit, "pH", "CalSpanGain", CStr(.CalSpanGain))
                            SaveCalibrationValue(Unit, "pH", "InputOffset", CStr(.InputOffset))
                            SaveCalibrationValue(Unit, "pH", "ZeroStandard", CStr(.ZeroStandard))
                        Else        ' otherwise load strings into ctlconfig object
                            ' Parsing stored strings throws on non-numeric text, which ends the
                            ' build in the Catch block. CInt also rounds a fractional offset to
                            ' the nearest whole number, with halves going to the even number.
                            .CalSpanGain = CSng(CalString)
                            .InputOffset = CInt(OffsetString)
                            .ZeroStandard = CSng(StdString)
                        End If
                        .ControlMode = 0                            ' manual
                        .InputModule = 1
                        .InputDevice = 0
                        .InputType = 4                               ' pH
                        .LoopType = 3                               ' LPT_AUX_CONTROL
                        .OutputAction = 4                           ' OAT_TRI_STATE
                        .NormConst = 14
                        .SetpointLowLimit = 2
                        .SetpointHighLimit = 14
                        .Setpoint = 7
                        .DisplayLowLimit = 2
                        .DisplayHighLimit = 14
                        .TrendLow = 2
                        .TrendHigh = 14
                        .DGain = 0
                        ' Loop kind index 3 selects the pH entries in the default gain lookup.
                        .PGain = GetDefGain(UnitIni(Unit).UnitType, Not CellLine, 3, UnitIni(Unit).VesselSize, "PGain")
                        .IGain = GetDefGain(UnitIni(Unit).UnitType, Not CellLine, 3, UnitIni(Unit).VesselSize, "IGain")
                        .ABSAudible = CInt(goLoops(Unit, Cnt).ABSAudible)
                        .ABSEnable = CInt(goLoops(Unit, Cnt).ABSEnable)
                        .ABSHigh = goLoops(Unit, Cnt).ABSHighLimit
                        .ABSLow = goLoops(Unit, Cnt).ABSLowLimit
                        .DEVAudible = CInt(goLoops(Unit, Cnt).DEVAudible)
                        .DEVEnable = CInt(goLoops(Unit, Cnt).DEVEnable)
                        .DEVHigh = goLoops(Unit, Cnt).DEVHighLimit
                        .DEVLow = goLoops(Unit, Cnt).DEVLowLimit
                    End With             ' LoopArray(Cnt)
                    ' The progress bar is advanced between the pH and DO loops, so pH/DO adds two
                    ' steps in total.
                    fProg.pbProgress.Value += 1 '8
                    Cnt = Cnt + 1        'increment loop number

                    '...................DO loop
                    DOLoopNumber = Cnt
                    ' DOLoopNumber becomes the slot right after pH. Its being 0 or more later
                    ' turns on the agitation cascade settings.
                    DOLp = LoopArray(Cnt)           'DO
                    With DOLp
                        .LpName = "DO"
                        .Units = "%DO"
                        .DispNum = Cnt + 1    ' loops displayed number 1 to 16
                        .Active = 1
                        .DecimalPlaces = 1
                        .EnableCalibration = 1
                        .Primary1 = 1
                        ' Same all-or-nothing rule as pH: only three non-empty stored strings are
                        ' parsed, otherwise all three defaults are applied and saved.
                        CalString = GetCalibrationItem(Unit, "DO", "CalSpanGain")
                        OffsetString = GetCalibrationItem(Unit, "DO", "InputOffset")
                        StdString = GetCalibrationItem(Unit, "DO", "ZeroStandard")
                        ' The DO defaults are span gain 0.04, offset 880 and zero standard 0. They
                        ' are saved so later builds read them back from storage.
                        If CalString = "" Or OffsetString = "" Or StdString = "" Then       ' if either is blank then insert defaults from unit#.ini INITDEFAULTS section
                            .CalSpanGain = 0.04
                            .InputOffset = 880           'ver 1.17 -2000
                            .ZeroStandard = 0
                            SaveCalibrationValue(Unit, "DO", "CalSpanGain", CStr(.CalSpanGain))
                            SaveCalibrationValue(Unit, "DO", "InputOffset", CStr(.InputOffset))
                            SaveCalibrationValue(Unit, "DO", "ZeroStandard", CStr(.ZeroStandard))
                        Else        ' otherwise load strings into ctlconfig object
                            .CalSpanGain = CSng(CalString)
                            .InputOffset = CInt(OffsetString)
                            .ZeroStandard = CSng(StdString)
                        End If
                        .ControlMode = 0                            ' manual
                        .InputModule = 1
                        .InputDevice = 1
                        .InputType = 5                               ' DO
                        .LoopType = 4                               ' LPT_PURE_CASCADE
                        .OutputAction = 4                           ' OAT_TRI_STATE,
                        .NormConst = 100
                        .SetpointLowLimit = 0
                        .SetpointHighLimit = 100
                        ' Unit type 2 allows DO setpoints up to 200, while the display and trend
                        ' ranges stay 0 to 100.
                        If UnitIni(Unit).UnitType = 2 Then .SetpointHighLimit = 200
                        .Setpoint = 0
                        .DisplayLowLimit = 0
                        .DisplayHighLimit = 100
                        .TrendLow = 0
                        .TrendHigh = 100
                        .DGain = 0
                        .PGain = GetDefGain(UnitIni(Unit).UnitType, Not CellLine, 4, UnitIni(Unit).VesselSize, "PGain")
                        .IGain = GetDefGain(UnitIni(Unit).UnitType, Not CellLine, 4, UnitIni(Unit).VesselSize, "IGain")
                        .ABSAudible = CInt(goLoops(Unit, Cnt).ABSAudible)
                        .ABSEnable = CInt(goLoops(Unit, Cnt).ABSEnable)
                        .ABSHigh = goLoops(Unit, Cnt).ABSHighLimit
                        .ABSLow = goLoops(Unit, Cnt).ABSLowLimit
                        .DEVAudible = CInt(goLoops(Unit, Cnt).DEVAudible)
                        .DEVEnable = CInt(goLoops(Unit, Cnt).DEVEnable)
                        .DEVHigh = goLoops(Unit, Cnt).DEVHighLimit
                        .DEVLow = goLoops(Unit, Cnt).DEVLowLimit
                    End With             ' LoopArray(Cnt)
                    Cnt = Cnt + 1        ' increment loop number
                End If          ' If Not UnitObj Is Nothing Then
            End If                     'module present

            '........................ on the older style gasmix module only

            '...................Air loop
            If UnitIni(Unit).NumTMFCs < 2 Then      ' do not do for dual or quad TMFCs models
                ' The older gas mix layout applies only when fewer than two TMFCs are fitted. Air,
                ' O2 and N2, and possibly CO2 or NH3, go on module 3 with output devices 3, 2, 1
                ' and 0.
                If UnitIni(Unit).GasMixMod = 1 Then
                    fProg.pbProgress.Value += 1 '9
                    ' Gas mix mode 3 drops the Air loop, so O2 moves up into the slot Air would
                    ' have used.
                    If UnitIni(Unit).GasMixMode <> 3 Then     'ver 1.22 no air loop in Trace option
                        ' The Air slot is recorded so the end-of-build control-mode reset can find
                        ' it.
                        AirLoopNumber = Cnt
                        AirLp = LoopArray(Cnt)       'Air
                        With AirLp
                            .LpName = "Air   (1)"
                            .Units = "%"
                            .DispNum = Cnt + 1    ' loops displayed number 1 to 16
                            .Active = 1
                            .DecimalPlaces = 1
                            .ControlMode = 0                        ' manual
                            ' These mixed-gas loops read no input and carry no alarm values from
                            ' goLoops. They are open loops driven by setpoint, with a 2000 PWM
                            ' period and ABSHigh fixed at 100.
                            .LoopType = 5                           ' LPT_INDEP_VARIABLE
                            .OutputAction = 0                       ' OAT_DIRECT
                            .OutputModuleA = 3
                            .OutputADevice = 3                      ' 3-way
                            .OutputMult = 100
                            .OutputTypeA = 2                        ' 4 - 20mA
                            .PWMPeriod = 2000
                            .SetpointLowLimit = 0
                            .SetpointHighLimit = 100
                            .Setpoint = 0
                            .DisplayLowLimit = 0
                            .DisplayHighLimit = 100
                            .TrendLow = 0
                            .TrendHigh = 100
                            .ABSHigh = 100
                        End With             ' LoopArray(Cnt)
                        ' Cnt only moves on when the Air loop was actually configured, keeping the
                        ' slots contiguous.
                        Cnt = Cnt + 1        ' increment loop number
                    End If               ' gasmixmod = 3
                    '...................Oxygen loop
                    fProg.pbProgress.Value += 1 '10
                    ' The O2 slot is recorded here and used later for the O2 cascade limits. In
                    ' the two-or-more TMFC branch O2FloLp sets the same variable.
                    O2LoopNumber = Cnt
                    OxyLp = LoopArray(Cnt)     'O2
                    With OxyLp
                        .LpName = "O2    (2)"
                        .Units = "%"
                        .DispNum = Cnt + 1    ' loops displayed number 1 to 16
                        .Active = 1
                        .DecimalPlaces = 1
                        .ControlMode = 0                        ' manual
                        .LoopType = 5                           ' LPT_INDEP_VARIABLE
                        .OutputAction = 0                       ' OAT_DIRECT
                        .OutputModuleA = 3
                        .OutputADevice = 2                      ' 3way
                        .OutputMult = 100
                        .OutputTypeA = 2                        ' 4 - 20mA
                        .PWMPeriod = 2000
                        .SetpointLowLimit = 0
                        .SetpointHighLimit = 100
                        .Setpoint = 0
                        .DisplayLowLimit = 0
                        .DisplayHighLimit = 100
                        .TrendLow = 0
                        .TrendHigh = 100
                        .ABSHigh = 100
                    End With             ' LoopArray(Cnt)
                    ' O2 is always followed by N2 in the next slot on this path.
                    Cnt = Cnt + 1        ' increment loop number

                    '...................N2 loop
                    fProg.pbProgress.Value += 1 '11
                    ' The N2 slot is recorded for the control-mode reset when fewer than two TMFCs
                    ' are fitted.
                    N2LoopNumber = Cnt
                    N2Lp = LoopArray(Cnt)      'N2
                    With N2Lp
                        .LpName = "N2    (3)"
                        .Units = "%"
                        .DispNum = Cnt + 1    ' loops displayed number 1 to 16
                        .Active = 1
                        .DecimalPlaces = 1
                        .ControlMode = 0                        ' manual
                        .LoopType = 5                           ' LPT_INDEP_VARIABLE
                        .OutputAction = 0                       ' OAT_DIRECT
                        .OutputModuleA = 3
                        .OutputADevice = 1                      ' 3way
                        .OutputMult = 100
                        .OutputTypeA = 2                        ' 4 - 20mA
                        .PWMPeriod = 2000
                        .SetpointLowLimit = 0
                        .SetpointHighLimit = 100
                        .Setpoint = 0
                        .DisplayLowLimit = 0
                        .DisplayHighLimit = 100
                        .TrendLow = 0
                        .TrendHigh = 100
                        .ABSHigh = 100
                    End With             ' LoopArray(Cnt)
                    Cnt = Cnt + 1        ' increment loop number
                    '...................CO2 loop
                    If UnitIni(Unit).GasMixMode = 1 Or UnitIni(Unit).GasMixMode = 5 Then
                        ' CO2 is added for gas mix modes 1 and 5. The AirLp variable is reused
                        ' only as a handle here; the slot itself is tracked by CO2LoopNumber,
                        ' while AirLoopNumber still points at the Air slot.
                        fProg.pbProgress.Value += 1 '11
                        CO2LoopNumber = Cnt           ' 3rd gas or CO2 when it appears
                        AirLp = LoopArray(Cnt)      'CO2 - ATTN No three gases so far can be blending
                        With AirLp                  ' into the pH loop as N/A
                            .LpName = "CO2   (4)"
                            .Units = "%"
                            .DispNum = Cnt + 1    ' loops displayed number 1 to 16
                            .Active = 1
                            .DecimalPlaces = 1
                            .ControlMode = 0                        ' manual
                            .LoopType = 5                           ' LPT_INDEP_VARIABLE
                            .OutputAction = 0                       ' OAT_DIRECT
                            .OutputModuleA = 3
                            .OutputADevice = 0                      ' 3way
                            ' The output multiplier and setpoint ceiling are both 20, while the
                            ' display and trend ranges stay 0 to 100.
                            .OutputMult = 20
                            .OutputTypeA = 2                        ' 4 - 20mA
                            .PWMPeriod = 2000
                            .SetpointLowLimit = 0
                            .SetpointHighLimit = 20
                            .Setpoint = 0
                            .DisplayLowLimit = 0
                            .DisplayHighLimit = 100
                            .TrendLow = 0
                            .TrendHigh = 100
                            .ABSHigh = 100
                        End With             ' LoopArray(Cnt)
                        Cnt = Cnt + 1        ' increment loop number
                    End If   ' If UnitIni(Unit).GasMixMode = 1 Then

                    '...................NH3 loop
                    If UnitIni(Unit).GasMixMode = 2 Then              ' if NH3 for pH or KCO3 for pH selected
                        '...................Third gas loop
                        NH3LoopNumber = Cnt             '3rd gas or NH3 when it appears
                        ' NH3 is added only for gas mix mode 2, and CO2 is added only for modes 1
                        ' and 5, so at most one of the two is placed as the fourth mixed gas.
                        NH3Lp = LoopArray(Cnt)      'NH3
                        With NH3Lp
                            .LpName = "NH3   (4)"
                            .Units = "%"
                            .DispNum = Cnt + 1    ' loops displayed number 1 to 16
                            .Active = 1
                            .DecimalPlaces = 1
                            .ControlMode = 0                        ' manual
                            .LoopType = 5                           ' LPT_INDEP_VARIABLE
                            .OutputAction = 0                       ' OAT_DIRECT
                            .OutputModuleA = 3
                            .OutputADevice = 0                      ' 3way
                            .OutputMult = 100
                            .OutputTypeA = 2                        ' 4 - 20mA
                            .PWMPeriod = 2000
                            .SetpointLowLimit = 0
                            .SetpointHighLimit = 100
                            .Setpoint = 0
                            .DisplayLowLimit = 0
                            .DisplayHighLimit = 100
                            .TrendLow = 0
                            .TrendHigh = 100
                            .ABSHigh = 100
                        End With             ' LoopArray(Cnt)
                        Cnt = Cnt + 1        ' increment loop number
                    End If  ' If UnitIni(Unit).GasMixMode = 2 Then
                End If ' GasMixMod = 1
                '...................gasflo loop
                If UnitIni(Unit).NumTMFCs = 1 And UnitIni(Unit).TMFCMod = 1 Then
                    ' The single-TMFC flow loop is added only when exactly one TMFC is fitted and
                    ' the TMFC module is present. With zero TMFCs no flow loop is built, even if
                    ' the module flag is set.
                    fProg.pbProgress.Value += 1 '12
                    ' GasFloLoopNumber is assigned only on this path. It triggers the gas-flow
                    ' cascade limits near the end.
                    GasFloLoopNumber = Cnt          'used for CO2 cascade for OxyNH3 on module 29 only
                    GasFloLp = LoopArray(Cnt)        'GasFlo
                    With GasFloLp
                        .LpName = "GasFlo"
                        .DispNum = Cnt + 1    ' loops displayed number 1 to 16
                        .Active = 1
                        ' SetGasFloParams is passed the same slot object and the TMFC range. The
                        ' fields assigned after this call are set last, so they override any of
                        ' the same fields the call sets.
                        Call SetGasFloParams(LoopArray(Cnt), UnitIni(Unit).TMFCRange)
                        .EnableCalibration = 1
                        .PGain = 1
                        .IGain = 1
                        .InputOffset = UnitIni(Unit).TMFCOffset(1)
                        .ZeroStandard = UnitIni(Unit).TMFCZeroStd(1)
                        .CalSpanGain = UnitIni(Unit).TMFCCalGain(1)
                        .InputModule = 8
                        .InputDevice = 0
                        .InputType = 12                           ' TMFC
                        .ControlMode = 0                        ' manual
                        .LoopType = 6                           ' LPT_FLOW
                        .OutputAction = 0                       ' OAT_DIRECT
                        .OutputModuleA = 8
                        .OutputADevice = 0                      ' tmfc   ' ver 1.0.0.3
                        .OutputMult = 100
                        .OutputTypeA = 7                        ' TMFCOUTPUT
                        .SetpointLowLimit = 0
                        .CascadeLowLimit = 0
                        .Setpoint = 0
                        .DisplayLowLimit = 0
                        .TrendLow = 0
                    End With     ' LoopArray(Cnt)
                    Cnt = Cnt + 1   ' increment loop number
                End If  ' If UnitIni(Unit).TMFCMod = 1 Then

            Else        ' DUAL or quad TMFCs module = 2 or 4
                'Add AIR loop if used only for Fermentation, Trace or GasSys
                If UnitIni(Unit).TMFCMod = 1 Then
                    ' With two or more TMFCs, the first TMFC channel (index 1, module 8) becomes
                    ' AirFlo for Fermentation mode or for any gas mix mode other than 3. Otherwise
                    ' it becomes N2Flo for exactly two TMFCs, or Gs1Flo for more.
                    If UnitIni(Unit).ControlMode = "Fermentation" Or UnitIni(Unit).GasMixMode <> 3 Then
                        fProg.pbProgress.Value += 1 '13
                        ' Only the AirFlo choice records AirLoopNumber. The reset that uses it
                        ' runs only for fewer than two TMFCs, so it is not reached on this path.
                        AirLoopNumber = Cnt          'used for CO2 cascade for Ox/NH3 on module 29 only
                        AirFloLp = LoopArray(Cnt)        'GasFlo
                        With AirFloLp
                            .LpName = "AirFlo (1)"    'Label to augment "GasFlo" if quad option in ControlMode = Trace
                            .DispNum = Cnt + 1    ' loops displayed number 1 to 16
                            .Active = 1
                            Call SetGasFloParams(LoopArray(Cnt), UnitIni(Unit).TMFCRange)
                            .EnableCalibration = 1
                            .PGain = 1
                            .IGain = 1
                            .InputOffset = UnitIni(Unit).TMFCOffset(1)
                            .ZeroStandard = UnitIni(Unit).TMFCZeroStd(1)
                            .CalSpanGain = UnitIni(Unit).TMFCCalGain(1)
                            .InputModule = 8
                            .InputDevice = 0
                            .InputType = 12                           ' TMFC
                            .ControlMode = 0                        ' manual
                            .LoopType = 6                           ' LPT_FLOW
                            .OutputAction = 0                       ' OAT_DIRECT
                            .OutputModuleA = 8
                            .OutputADevice = 0                      ' tmfc   ' ver 1.0.0.3
                            .OutputMult = 100
                            .OutputTypeA = 7                        ' TMFCOUTPUT
                            .SetpointLowLimit = 0
                            .CascadeLowLimit = 0
                            .Setpoint = 0
                            .DisplayLowLimit = 0
                            .TrendLow = 0
                        End With     ' LoopArray(Cnt)
                        Cnt = Cnt + 1   ' increment loop number
                    Else              'add N2Flo (GasSys with dual TMFCs model)'2012-02-14
                        ' With two TMFCs in gas mix mode 3 outside Fermentation, channel 1 is
                        ' labelled N2Flo and its slot is stored in N2LoopNumber.
                        If UnitIni(Unit).NumTMFCs = 2 Then          'TMFC 1 = N2 and TMFC2 = O2
                            fProg.pbProgress.Value += 1 '13?
                            N2LoopNumber = Cnt          'used for O2 cascade for Ox/NH3 on module 29 only
                            N2FloLp = LoopArray(Cnt)        'GasFlo
                            With N2FloLp
                                .LpName = "N2Flo  (1)"    'Label to acknowledge amount of N2 in GasSys
                                .DispNum = Cnt + 1    ' loops displayed number 1 to 16
                                .Active = 1
                                Call SetGasFloParams(LoopArray(Cnt), UnitIni(Unit).TMFCRange)
                                .EnableCalibration = 1
                                .PGain = 1
                                .IGain = 1
                                .InputOffset = UnitIni(Unit).TMFCOffset(1)
                                .ZeroStandard = UnitIni(Unit).TMFCZeroStd(1)
                                .CalSpanGain = UnitIni(Unit).TMFCCalGain(1)
                                .InputModule = 8
                                .InputDevice = 0
                                .InputType = 12                           ' TMFC
                                .ControlMode = 0                        ' manual
                                .LoopType = 6                           ' LPT_FLOW
                                .OutputAction = 0                       ' OAT_DIRECT
                                .OutputModuleA = 8
                                .OutputADevice = 0                      ' tmfc   ' ver 1.0.0.3
                                .OutputMult = 100
                                .OutputTypeA = 7                        ' TMFCOUTPUT
                                .SetpointLowLimit = 0
                                .CascadeLowLimit = 0
                                .Setpoint = 0
                                .DisplayLowLimit = 0
                                .TrendLow = 0
                            End With     ' LoopArray(Cnt)
                            Cnt = Cnt + 1   ' increment loop number
                        Else                      '2012-06-20
                            ' Three or more TMFCs in the same mode make channel 1 a generic gas
                            ' flow loop. No loop number variable is recorded for it.
                            fProg.pbProgress.Value += 1 '13
                            Gas1FloLp = LoopArray(Cnt)        'GasFlo
                            With Gas1FloLp
                                .LpName = "Gs1Flo (1)"
                                .DispNum = Cnt + 1    ' loops displayed number 1 to 16
                                .Active = 1
                                Call SetGasFloParams(LoopArray(Cnt), UnitIni(Unit).TMFCRange)
                                .EnableCalibration = 1
                                .PGain = 1
                                .IGain = 1
                                .InputOffset = UnitIni(Unit).TMFCOffset(1)
                                .ZeroStandard = UnitIni(Unit).TMFCZeroStd(1)
                                .CalSpanGain = UnitIni(Unit).TMFCCalGain(1)
                                .InputModule = 8
                                .InputDevice = 0
                                .InputType = 12                           ' TMFC
                                .ControlMode = 0                        ' manual
                                .LoopType = 6                           ' LPT_FLOW
                                .OutputAction = 0                       ' OAT_DIRECT
                                .OutputModuleA = 8
                                .OutputADevice = 0                      ' tmfc   ' ver 1.0.0.3
                                .OutputMult = 100
                                .OutputTypeA = 7                        ' TMFCOUTPUT
                                .SetpointLowLimit = 0
                                .CascadeLowLimit = 0
                                .Setpoint = 0
                                .DisplayLowLimit = 0
                                .TrendLow = 0
                            End With     ' LoopArray(Cnt)
                            Cnt = Cnt + 1

                        End If

                    End If          'mode = Fermentation or (GasMixMode <> trace)
                    '...................gas flo loop
                    fProg.pbProgress.Value += 1 '14
                    ' Whenever this branch runs, the second TMFC channel (index 2, module 9)
                    ' always becomes O2Flo. Its slot goes into O2LoopNumber, so the O2 cascade
                    ' limits at the end apply to it.
                    O2LoopNumber = Cnt            'O2Flo
                    O2FloLp = LoopArray(Cnt)
                    With O2FloLp
                        .LpName = "O2Flo  (2)"
                        .DispNum = Cnt + 1    ' loops displayed number 1 to 16
                        .Active = 1
                        ' For unit type 2 with a range above 20 and fewer than four TMFCs, the O2
                        ' flow range is reduced. A range of 63.9 or more gives 32, so 64 becomes
                        ' 32 and 50 becomes 15, while 20 is passed through unchanged because it is
                        ' not above 20.
                        If UnitIni(Unit).UnitType = 2 And UnitIni(Unit).TMFCRange > 20 And UnitIni(Unit).NumTMFCs < 4 Then
                            If UnitIni(Unit).TMFCRange >= 63.9 Then
                                Call SetGasFloParams(LoopArray(Cnt), 32)
                            Else
                                Call SetGasFloParams(LoopArray(Cnt), 15)
                            End If
                        Else
                            Call SetGasFloParams(LoopArray(Cnt), UnitIni(Unit).TMFCRange)
                        End If
                        .EnableCalibration = 1
                        .PGain = 1
                        .IGain = 1
                        .InputOffset = UnitIni(Unit).TMFCOffset(2)
                        .ZeroStandard = UnitIni(Unit).TMFCZeroStd(2)
                        .CalSpanGain = UnitIni(Unit).TMFCCalGain(2)
                        .InputModule = 9
                        .InputDevice = 0
                        .InputType = 12                           ' TMFC
                        .ControlMode = 0                        ' manual
                        .LoopType = 6                           ' LPT_FLOW
                        .OutputAction = 0                       ' OAT_DIRECT
                        .OutputModuleA = 9
                        .OutputADevice = 0                      ' tmfc   ' ver 1.0.0.3
                        .OutputMult = 100
                        .OutputTypeA = 7                        ' TMFCOUTPUT
                        .SetpointLowLimit = 0
                        .CascadeLowLimit = 0
                        .Setpoint = 0
                        .DisplayLowLimit = 0
                        .TrendLow = 0
                    End With     ' LoopArray(Cnt)
                    Cnt = Cnt + 1

                End If  ' If UnitIni(Unit).TMFCMod = 1 Then
            End If  '3 4-way or 2-way module option

            'here if 3 or 4 gas mix module
            If UnitIni(Unit).NumTMFCs = 3 Then
                ' The third TMFC channel (index 3, module 10) for three-TMFC units is chosen by
                ' gas mix mode: 1 gives CO2Flo, 2 gives NH3Flo, 0 gives Gs3Flo and any other mode
                ' gives N2Flo.
                If UnitIni(Unit).TMFCMod = 1 Then
                    If UnitIni(Unit).GasMixMode = 1 Then
                        fProg.pbProgress.Value += 1 '14
                        CO2FloLp = LoopArray(Cnt)        'was gasflo - changed to CO2flo 2010-03-26
                        CO2LoopNumber = Cnt
                        With CO2FloLp
                            .LpName = "CO2Flo (3)"
                            .DispNum = Cnt + 1    ' loops displayed number 1 to 16
                            .Active = 1
                            ' The CO2 ranges 23.584 and 11.055 are 32 and 15 multiplied by 0.737,
                            ' the same factor used in the plain case. For example, TMFCRange 10
                            ' gives 7.37.
                            If UnitIni(Unit).UnitType = 2 And UnitIni(Unit).TMFCRange > 20 Then
                                If UnitIni(Unit).TMFCRange >= 63.9 Then
                                    Call SetGasFloParams(LoopArray(Cnt), 23.584)  '32?
                                Else
                                    Call SetGasFloParams(LoopArray(Cnt), 11.055)  '15?
                                End If
                            Else
                                ' For other unit types, or a range of 20 or less, the CO2 range is
                                ' the TMFC range times 0.737, for example 20 gives 14.74.
                                Call SetGasFloParams(LoopArray(Cnt), UnitIni(Unit).TMFCRange * 0.737)
                            End If
                            .EnableCalibration = 1
                            .PGain = 1
                            .IGain = 1
                            .InputOffset = UnitIni(Unit).TMFCOffset(3)
                            .ZeroStandard = UnitIni(Unit).TMFCZeroStd(3)
                            .CalSpanGain = UnitIni(Unit).TMFCCalGain(3)
                            .InputModule = 10
                            .InputDevice = 0
                            .InputType = 12                           ' TMFC
                            .ControlMode = 0                        ' manual
                            .LoopType = 6                           ' LPT_FLOW
                            .OutputAction = 0                       ' OAT_DIRECT
                            .OutputModuleA = 10
                            .OutputADevice = 0                      ' tmfc   ' ver 1.0.0.3
                            .OutputMult = 20
                            .OutputTypeA = 7                        ' TMFCOUTPUT
                            .SetpointLowLimit = 0
                            .CascadeLowLimit = 0
                            .Setpoint = 0
                            .DisplayLowLimit = 0
                            .TrendLow = 0
                        End With     ' LoopArray(Cnt)
                        Cnt = Cnt + 1
                    ElseIf UnitIni(Unit).GasMixMode = 2 Then
                        ' NH3Flo uses the same 32, 15 or unchanged range rule as O2Flo and, like
                        ' CO2Flo, an output multiplier of 20. It records NH3LoopNumber.
                        fProg.pbProgress.Value += 1 '13
                        NH3FloLp = LoopArray(Cnt)        'was gasflo - changed to NH3flo 2010-03-26
                        NH3LoopNumber = Cnt
                        With NH3FloLp
                            .LpName = "NH3Flo (3)"
                            .DispNum = Cnt + 1    ' loops displayed number 1 to 16
                            .Active = 1
                            If UnitIni(Unit).UnitType = 2 And UnitIni(Unit).TMFCRange > 20 Then
                                If UnitIni(Unit).TMFCRange >= 63.9 Then
                                    Call SetGasFloParams(LoopArray(Cnt), 32)
                                Else
                                    Call SetGasFloParams(LoopArray(Cnt), 15)
                                End If
                            Else
                                Call SetGasFloParams(LoopArray(Cnt), UnitIni(Unit).TMFCRange)
                            End If
                            .EnableCalibration = 1
                            .PGain = 1
                            .IGain = 1
                            .InputOffset = UnitIni(Unit).TMFCOffset(3)
                            .ZeroStandard = UnitIni(Unit).TMFCZeroStd(3)
                            .CalSpanGain = UnitIni(Unit).TMFCCalGain(3)
                            .InputModule = 10
                            .InputDevice = 0
                            .InputType = 12                           ' TMFC
                            .ControlMode = 0                        ' manual
                            .LoopType = 6                           ' LPT_FLOW
                            .OutputAction = 0                       ' OAT_DIRECT
                            .OutputModuleA = 10
                            .OutputADevice = 0                      ' tmfc   ' ver 1.0.0.3
                            .OutputMult = 20
                            .OutputTypeA = 7                        ' TMFCOUTPUT
                            .SetpointLowLimit = 0
                            .CascadeLowLimit = 0
                            .Setpoint = 0
                            .DisplayLowLimit = 0
                            .TrendLow = 0
                        End With     ' LoopArray(Cnt)
                        Cnt = Cnt + 1
                    ElseIf UnitIni(Unit).GasMixMode = 0 Then
                        ' Gas mix mode 0 labels channel 3 as a generic third gas flow with
                        ' multiplier 100 and records no loop number.
                        fProg.pbProgress.Value += 1 '13
                        TraceFloLp = LoopArray(Cnt)        'GasFlo
                        With TraceFloLp
                            .LpName = "Gs3Flo (3)"
                            .DispNum = Cnt + 1    ' loops displayed number 1 to 16
                            .Active = 1
                            If UnitIni(Unit).UnitType = 2 And UnitIni(Unit).TMFCRange > 20 Then
                                If UnitIni(Unit).TMFCRange >= 63.9 Then
                                    Call SetGasFloParams(LoopArray(Cnt), 32)
                                Else
                                    Call SetGasFloParams(LoopArray(Cnt), 15)
                                End If
                            Else
                                Call SetGasFloParams(LoopArray(Cnt), UnitIni(Unit).TMFCRange)
                            End If
                            .EnableCalibration = 1
                            .PGain = 1
                            .IGain = 1
                            .InputOffset = UnitIni(Unit).TMFCOffset(3)
                            .ZeroStandard = UnitIni(Unit).TMFCZeroStd(3)
                            .CalSpanGain = UnitIni(Unit).TMFCCalGain(3)
                            .InputModule = 10
                            .InputDevice = 0
                            .InputType = 12                           ' TMFC
                            .ControlMode = 0                        ' manual
                            .LoopType = 6                           ' LPT_FLOW
                            .OutputAction = 0                       ' OAT_DIRECT
                            .OutputModuleA = 10
                            .OutputADevice = 0                      ' tmfc   ' ver 1.0.0.3
                            .OutputMult = 100
                            .OutputTypeA = 7                        ' TMFCOUTPUT
                            .SetpointLowLimit = 0
                            .CascadeLowLimit = 0
                            .Setpoint = 0
                            .DisplayLowLimit = 0
                            .TrendLow = 0
                        End With     ' LoopArray(Cnt)
                        Cnt = Cnt + 1
                    Else
                        ' Any mode other than 0, 1 or 2 makes channel 3 an N2 flow loop and moves
                        ' N2LoopNumber to this slot.
                        fProg.pbProgress.Value += 1 '13
                        N2FloLp = LoopArray(Cnt)        'N2Flo
                        N2LoopNumber = Cnt
                        With N2FloLp
                            .LpName = "N2Flo  (3)"
                            .DispNum = Cnt + 1    ' loops displayed number 1 to 16
                            .Active = 1
                            If UnitIni(Unit).UnitType = 2 And UnitIni(Unit).TMFCRange > 20 Then
                                If UnitIni(Unit).TMFCRange >= 63.9 Then
                                    Call SetGasFloParams(LoopArray(Cnt), 32)
                                Else
                                    Call SetGasFloParams(LoopArray(Cnt), 15)
                                End If
                            Else
                                Call SetGasFloParams(LoopArray(Cnt), UnitIni(Unit).TMFCRange)
                            End If
                            .EnableCalibration = 1
                            .PGain = 1
                            .IGain = 1
                            .InputOffset = UnitIni(Unit).TMFCOffset(3)
                            .ZeroStandard = UnitIni(Unit).TMFCZeroStd(3)
                            .CalSpanGain = UnitIni(Unit).TMFCCalGain(3)
                            .InputModule = 10
                            .InputDevice = 0
                            .InputType = 12                           ' TMFC
                            .ControlMode = 0                        ' manual
                            .LoopType = 6                           ' LPT_FLOW
                            .OutputAction = 0                       ' OAT_DIRECT
                            .OutputModuleA = 10
                            .OutputADevice = 0                      ' tmfc   ' ver 1.0.0.3
                            .OutputMult = 100
                            .OutputTypeA = 7                        ' TMFCOUTPUT
                            .SetpointLowLimit = 0
                            .CascadeLowLimit = 0
                            .Setpoint = 0
                            .DisplayLowLimit = 0
                            .TrendLow = 0
                        End With     ' LoopArray(Cnt)
                        Cnt = Cnt + 1
                    End If
                End If
            ElseIf UnitIni(Unit).NumTMFCs = 4 Then    ' ver 1.0.0.7 entire else section
                If UnitIni(Unit).TMFCMod = 1 Then
                    ' added here to find if in Trace or GasSys mode - but only uses N2Flo to do this
                    If (UnitIni(Unit).GasMixMode = 3 Or UnitIni(Unit).GasMixMode = 4 Or UnitIni(Unit).GasMixMode = 5) Then  'Trace or GasSys but not Bulk or CO2/N2
                        'add N2Flo to the control screen
                        'In Trace mode add N2Flo loop 2011-02-17
                        fProg.pbProgress.Value += 1
                        ' Gas mix modes 3, 4 and 5 make channel 3 N2Flo. Mode 5 then also gets
                        ' CO2Flo on channel 4, so both are present together.
                        N2LoopNumber = Cnt
                        N2FloLp = LoopArray(Cnt)        'N2Flo
                        With N2FloLp
                            .LpName = "N2Flo  (3)"
                            .DispNum = Cnt + 1    ' loops displayed number 1 to 16
                            .Active = 1
                            Call SetGasFloParams(LoopArray(Cnt), UnitIni(Unit).TMFCRange)
                            .EnableCalibration = 1
                            .PGain = 1
                            .IGain = 1
                            .InputOffset = UnitIni(Unit).TMFCOffset(3)
                            .ZeroStandard = UnitIni(Unit).TMFCZeroStd(3)
                            .CalSpanGain = UnitIni(Unit).TMFCCalGain(3)
                            .InputModule = 10
                            .InputDevice = 0
                            .InputType = 12                           ' TMFC
                            .ControlMode = 0                        ' manual
                            .LoopType = 6                           ' LPT_FLOW
                            .OutputAction = 0                       ' OAT_DIRECT
                            .OutputModuleA = 10
                            .OutputADevice = 0                      ' tmfc   ' ver 1.0.0.3
                            .OutputMult = 100
                            .OutputTypeA = 7                        ' TMFCOUTPUT
                            .SetpointLowLimit = 0
                            .CascadeLowLimit = 0
                            .Setpoint = 0
                            .DisplayLowLimit = 0
                            .TrendLow = 0
                        End With     ' LoopArray(Cnt)
                        Cnt = Cnt + 1
                    Else    '    add Gs3Flo for option B = ALL others except Trace, GasSys or KCO3?
                        fProg.pbProgress.Value += 1
                        TraceFloLp = LoopArray(Cnt)        'GasFlo
                        With TraceFloLp
                            .LpName = "Gs3Flo (3)"
                            .DispNum = Cnt + 1    ' loops displayed number 1 to 16
                            .Active = 1
                            Call SetGasFloParams(LoopArray(Cnt), UnitIni(Unit).TMFCRange)
                            .EnableCalibration = 1
                            .PGain = 1
                            .IGain = 1
                            .InputOffset = UnitIni(Unit).TMFCOffset(3)
                            .ZeroStandard = UnitIni(Unit).TMFCZeroStd(3)
                            .CalSpanGain = UnitIni(Unit).TMFCCalGain(3)
                            .InputModule = 10
                            .InputDevice = 0
                            .InputType = 12                           ' TMFC
                            .ControlMode = 0                        ' manual
                            .LoopType = 6                           ' LPT_FLOW
                            .OutputAction = 0                       ' OAT_DIRECT
                            .OutputModuleA = 10
                            .OutputADevice = 0                      ' tmfc   ' ver 1.0.0.3
                            .OutputMult = 100
                            .OutputTypeA = 7                        ' TMFCOUTPUT
                            .SetpointLowLimit = 0
                            .CascadeLowLimit = 0
                            .Setpoint = 0
                            .DisplayLowLimit = 0
                            .TrendLow = 0
                        End With     ' LoopArray(Cnt)
                        Cnt = Cnt + 1
                    End If
                    ' Modes 1 and 5 make channel 4 CO2Flo with the range times 0.737, for example
                    ' range 30 gives 22.11. No output multiplier is assigned in this block.
                    If (UnitIni(Unit).GasMixMode = 1 Or UnitIni(Unit).GasMixMode = 5) Then      ' add CO2flo
                        fProg.pbProgress.Value += 1
                        CO2FloLp = LoopArray(Cnt)        ' CO2Flo
                        CO2LoopNumber = Cnt
                        With CO2FloLp
                            .LpName = "CO2Flo (4)"
                            .DispNum = Cnt + 1    ' loops displayed number 1 to 16
                            .Active = 1
                            ' The CO2 range is scaled the same way as in the three-TMFC case,
                            ' without the unit-type-2 branch.
                            Call SetGasFloParams(LoopArray(Cnt), UnitIni(Unit).TMFCRange * 0.737)
                            .EnableCalibration = 1
                            .PGain = 1
                            .IGain = 1
                            .InputOffset = UnitIni(Unit).TMFCOffset(4)
                            .ZeroStandard = UnitIni(Unit).TMFCZeroStd(4)
                            .CalSpanGain = UnitIni(Unit).TMFCCalGain(4)
                            .InputModule = 11
                            .InputDevice = 0
                            .InputType = 12                           ' TMFC
                            .ControlMode = 0                        ' manual
                            .LoopType = 6                           ' LPT_FLOW
                            .OutputAction = 0                       ' OAT_DIRECT
                            .OutputModuleA = 11
                            .OutputADevice = 0
                            .OutputTypeA = 7
                            .SetpointLowLimit = 0
                            .CascadeLowLimit = 0
                            .Setpoint = 0
                            .DisplayLowLimit = 0
                            .TrendLow = 0
                        End With     ' LoopArray(Cnt)
                        Cnt = Cnt + 1
                    ElseIf UnitIni(Unit).GasMixMode = 2 Then
                        ' Mode 2 makes channel 4 NH3Flo with an output multiplier of 20, matching
                        ' the three-TMFC NH3 channel.
                        fProg.pbProgress.Value += 1
                        NH3FloLp = LoopArray(Cnt)        ' NH3Flo
                        NH3LoopNumber = Cnt
                        With NH3FloLp
                            .LpName = "NH3Flo (4)"
                            .DispNum = Cnt + 1    ' loops displayed number 1 to 16
                            .Active = 1
                            Call SetGasFloParams(LoopArray(Cnt), UnitIni(Unit).TMFCRange)
                            .EnableCalibration = 1
                            .PGain = 1
                            .IGain = 1
                            .InputOffset = UnitIni(Unit).TMFCOffset(4)
                            .ZeroStandard = UnitIni(Unit).TMFCZeroStd(4)
                            .CalSpanGain = UnitIni(Unit).TMFCCalGain(4)
                            .InputModule = 11
                            .InputDevice = 0
                            .InputType = 12                           ' TMFC
                            .ControlMode = 0                        ' manual
                            .LoopType = 6                           ' LPT_FLOW
                            .OutputAction = 0                       ' OAT_DIRECT
                            .OutputModuleA = 11
                            .OutputADevice = 0
                            .OutputMult = 20
                            .OutputTypeA = 7
                            .SetpointLowLimit = 0
                            .CascadeLowLimit = 0
                            .Setpoint = 0
                            .DisplayLowLimit = 0
                            .TrendLow = 0
                        End With     ' LoopArray(Cnt)
                        Cnt = Cnt + 1
                    Else
                        ' All remaining modes make channel 4 a generic fourth gas flow with
                        ' multiplier 100 and no loop number recorded.
                        fProg.pbProgress.Value += 1
                        Gas4FloLp = LoopArray(Cnt)        ' Gas4Flo
                        With Gas4FloLp
                            .LpName = "Gs4Flo (4)"
                            .DispNum = Cnt + 1    ' loops displayed number 1 to 16
                            .Active = 1
                            Call SetGasFloParams(LoopArray(Cnt), UnitIni(Unit).TMFCRange)
                            .EnableCalibration = 1
                            .PGain = 1
                            .IGain = 1
                            .InputOffset = UnitIni(Unit).TMFCOffset(4)
                            .ZeroStandard = UnitIni(Unit).TMFCZeroStd(4)
                            .CalSpanGain = UnitIni(Unit).TMFCCalGain(4)
                            .InputModule = 11
                            .InputDevice = 0
                            .InputType = 12                           ' TMFC
                            .ControlMode = 0                        ' manual
                            .LoopType = 6                           ' LPT_FLOW
                            .OutputAction = 0                       ' OAT_DIRECT
                            .OutputModuleA = 11
                            .OutputADevice = 0
                            .OutputMult = 100
                            .OutputTypeA = 7
                            .SetpointLowLimit = 0
                            .CascadeLowLimit = 0
                            .Setpoint = 0
                            .DisplayLowLimit = 0
                            .TrendLow = 0
                        End With     ' LoopArray(Cnt)
                        Cnt = Cnt + 1
                    End If
                End If

            End If

            '...................................user loops
            If UserLpCount > 0 Then
                ' User loops fill whatever slots are left after the built-in ones, in list order.
                ListCnt = 0
                ' The Cnt < 16 guard stops at the last slot, so extra user loops are dropped
                ' without notice. For example, 12 built-in loops leave slots 12 to 15, so only the
                ' first four of six user loops are written.
                While ListCnt < UserLpCount And Cnt < 16
                    ' Most fields are copied from the stored user loop definition. Control mode,
                    ' output multiplier, D gain, deadband, calibration enable and Primary1 are
                    ' forced to fixed values whatever the definition holds.
                    uLoop = LoopArray(Cnt)
                    With uLoop
                        .LpName = UserLoops(ListCnt).LpName     ' setup according to ini software defaults
                        .Units = UserLoops(ListCnt).Units
                        .DispNum = Cnt + 1    ' loops displayed number 1 to 16
                        .Active = 1
                        .DecimalPlaces = UserLoops(ListCnt).DecimalPlaces
                        .ABSAudible = UserLoops(ListCnt).ABSAudible
                        .ABSEnable = UserLoops(ListCnt).ABSEnable
                        .ABSHigh = UserLoops(ListCnt).ABSHigh
                        .ABSLow = UserLoops(ListCnt).ABSLow
                        .DEVAudible = UserLoops(ListCnt).DEVAudible
                        .DEVEnable = UserLoops(ListCnt).DEVEnable
                        .DEVHigh = UserLoops(ListCnt).DEVHigh
                        .DEVLow = UserLoops(ListCnt).DEVLow
                        .DGain = 0
                        .CalSpanGain = UserLoops(ListCnt).CalSpanGain
                        .CascadeEnable = UserLoops(ListCnt).CascadeEnable
                        .CascadeFrom = UserLoops(ListCnt).CascadeFrom
                        .CascadeGain = UserLoops(ListCnt).CascadeGain
                        .CascadeHighLimit = UserLoops(ListCnt).CascadeHighLimit
                        .CascadeLinear = UserLoops(ListCnt).CascadeLinear
                        .CascadeLowLimit = UserLoops(ListCnt).CascadeLowLimit
                        .CascadeOffset = UserLoops(ListCnt).CascadeOffset
                        .Deadband = 0
                        .EnableCalibration = 1
                        .FilterBand = UserLoops(ListCnt).FilterBand
                        .FilterGain = UserLoops(ListCnt).FilterGain
                        .IGain = UserLoops(ListCnt).IGain
                        .PGain = UserLoops(ListCnt).PGain
                        .Primary1 = 1
                        .PumpAsgn = UserLoops(ListCnt).PumpAsgn
                        .PumpMode = UserLoops(ListCnt).PumpMode
                        .PWMPeriod = UserLoops(ListCnt).PWMPeriod
                        .InputDevice = UserLoops(ListCnt).InputDevice
                        .InputModule = UserLoops(ListCnt).InputModule
                        .InputOffset = UserLoops(ListCnt).InputOffset
                        .InputType = UserLoops(ListCnt).InputType
                        .mAmp0To20 = UserLoops(ListCnt).mAmp0To20
                        .NormConst = UserLoops(ListCnt).NormConst
                        .AgitBoostInc = UserLoops(ListCnt).AgitBoostInc
                        .AgitBoostStart = UserLoops(ListCnt).AgitBoostStart
                        .CalFlowRate = UserLoops(ListCnt).CalFlowRate
                        ' User loops always start in manual, like every built-in loop above.
                        .ControlMode = 0                        ' start as manual
                        .TotalFlowRate = UserLoops(ListCnt).TotalFlowRate
                        .LoopType = UserLoops(ListCnt).LoopType
                        .OutputAction = UserLoops(ListCnt).OutputAction
                        .OutputModuleA = UserLoops(ListCnt).OutputModuleA
                        .OutputADevice = UserLoops(ListCnt).OutputADevice
                        .OutputMult = 100
                        .OutputTypeA = UserLoops(ListCnt).OutputTypeA
                        .SerialConfigFile = UserLoops(ListCnt).SerialConfigFile
                        .SetpointLowLimit = UserLoops(ListCnt).SetpointLowLimit
                        .SetpointHighLimit = UserLoops(ListCnt).SetpointHighLimit
                        .Setpoint = UserLoops(ListCnt).Setpoint
                        .DisplayLowLimit = UserLoops(ListCnt).DisplayLowLimit
                        .DisplayHighLimit = UserLoops(ListCnt).DisplayHighLimit
                        .TrendLow = UserLoops(ListCnt).TrendLow
                        .TrendHigh = UserLoops(ListCnt).TrendHigh
                        .TrendColor = UserLoops(ListCnt).TrendColor
                        .ShutDown = UserLoops(ListCnt).ShutDown
                    End With     ' LoopArray(Cnt)
                    ListCnt = ListCnt + 1
                    Cnt = Cnt + 1
                End While
            End If  ' if usrlpcount zero do nothing

            ' Manual mode is reasserted for the Air, O2, N2 and CO2 slots only when fewer than two
            ' TMFCs are fitted. Each number is range-checked so a -1 (loop not placed) is skipped.
            If UnitIni(Unit).NumTMFCs < 2 Then      ' ver 1.0.0.7 only no change in dual or quad open loop
                If O2LoopNumber >= 0 And O2LoopNumber < 16 Then
                    LoopArray(O2LoopNumber).ControlMode = 0      ' specific change for 4 gas only
                End If
                If N2LoopNumber >= 0 And N2LoopNumber < 16 Then
                    LoopArray(N2LoopNumber).ControlMode = 0      ' specific change for 4 gas only
                End If
                If AirLoopNumber >= 0 And AirLoopNumber < 16 Then
                    LoopArray(AirLoopNumber).ControlMode = 0      ' specific change for 4 gas only
                End If
                If CO2LoopNumber >= 0 And CO2LoopNumber < 16 Then
                    LoopArray(CO2LoopNumber).ControlMode = 0      ' specific change for 4 gas only
                End If
            End If
            If CascLoopNumber <> -1 And GasFloLoopNumber <> -1 Then
                TempLp = LoopArray(CascLoopNumber)        'now do specific tweaks where required
                With TempLp
                    .CascadeFrom = GasFloLoopNumber
                    .CascadeOffset = 0
                    .CascadeLowLimit = 25
                    .CascadeHighLimit = 100
                    .CascadeLinear = 1
                    .CascadeGain = 1
                    .CascadeEnable = 1   ' try enabled
                End With             ' TempLp
            End If
            'now do specific tweaks where required depending on active options
            'if dolpnumber >= zero  then we have the agitation acting as a setpoint master loop
            If DOLoopNumber >= 0 Then
                ' With a DO loop present, the agitation loop (always slot 0) gets cascade limits
                ' equal to its own setpoint limits, for example 50 to 1200 or 25 to 200 for cell
                ' culture, and a gain of 0.5. The cascade is left disabled and linearity off.
                AgitLp = LoopArray(AgitLoopNumber)
                With AgitLp
                    .CascadeFrom = -1
                    .CascadeOffset = 0
                    ' The limits are copied from the setpoint limits already set in the agitation
                    ' block, so that block must run first.
                    .CascadeLowLimit = .SetpointLowLimit
                    .CascadeHighLimit = .SetpointHighLimit
                    .CascadeLinear = 0
                    .CascadeGain = 0.5
                    .CascadeEnable = 0
                End With             ' AgitLp
            End If
            ' Whichever loop holds O2LoopNumber, the mixed-gas O2 loop or O2Flo, gets cascade
            ' limits equal to its setpoint limits at this point, linear mode and the cascade
            ' disabled. Because the N2, CO2 and NH3 flow blocks can follow O2Flo, this runs only
            ' after all slots are filled.
            If O2LoopNumber >= 0 Then
                OxyLp = LoopArray(O2LoopNumber)
                With OxyLp
                    .CascadeFrom = -1
                    .CascadeLowLimit = .SetpointLowLimit
                    .CascadeHighLimit = .SetpointHighLimit
                    .CascadeLinear = 1
                    .CascadeEnable = 0
                End With             ' OxyLp
            End If
            ' Only the single-TMFC GasFlo loop sets GasFloLoopNumber. It gets the same disabled,
            ' linear cascade limits copied from its setpoint limits, with AgitLp reused only as a
            ' handle.
            If GasFloLoopNumber >= 0 Then
                AgitLp = LoopArray(GasFloLoopNumber)
                With AgitLp
                    .CascadeFrom = -1
                    .CascadeLowLimit = .SetpointLowLimit
                    .CascadeHighLimit = .SetpointHighLimit
                    .CascadeLinear = 1
                    .CascadeEnable = 0 ' NEW Disabled
                End With             ' AgitLp
            End If
            MainForm.UpdateDelay = 3
            ' LastLoopNumber is the highest occupied slot. For example, nine loops leave Cnt at 9
            ' and store 8; with no optional loops it is 1, since agitation and temperature are
            ' always present.
            UnitIni(Unit).LastLoopNumber = Cnt - 1
            ' This key is still inside the [CONTROLLER] section because no loop section header has
            ' been appended yet.
            UnitCfgInfo = UnitCfgInfo & "LastLoopNumber=" & Cnt - 1 & vbNewLine
            ' All sixteen slots are written as sections "[00]" to "[15]", including inactive ones,
            ' each followed by that loop's own configuration text.
            For ListCnt = 0 To 15
                UnitCfgInfo = UnitCfgInfo & "[" & Format(ListCnt, "00") & "]" & vbNewLine
                UnitCfgInfo = UnitCfgInfo & LoopArray(ListCnt).LpCfgString
            Next ListCnt
            ' An [END] marker closes the text after the last loop section.
            UnitCfgInfo = UnitCfgInfo & "[END]" & vbNewLine
            ' The file name carries the unit number, for example unit 2 writes CONTROL2.CFG in the
            ' active folder.
            UnitFileName = "D:\Active\CONTROL" & CStr(Unit) & ".CFG"
            ' The file is written only after the whole string is built, so an exception earlier
            ' leaves the previous file in place.
            SaveIniFile(UnitFileName, UnitCfgInfo)
            ' Backup copies are made right after the configuration file is saved, before any
            ' sterilization or DLL step.
            CopyBF115ToBackup(Unit)         'ver 1.0.3.4
            CopyAgitCalToBackup(Unit)       'ver 1.0.3.4
            ' Only unit types 1 and 2 check the sterilization sequence file.
            If UnitIni(Unit).UnitType = 1 Or UnitIni(Unit).UnitType = 2 Then
                ' CheckSterSeqFile is called with True for this unit before the file name is
                ' chosen by unit type.
                Call CheckSterSeqFile(Unit, True)
                If UnitIni(Unit).UnitType = 1 Then
                    SterFileName = "D:\Active\415STERCFG" & CStr(Unit) & ".XML"
                Else
                    SterFileName = "D:\Active\510STERCFG" & CStr(Unit) & ".XML"
                End If
            End If

            ' The DLL transfer runs only when the caller asks to activate changes, and only after
            ' the file and backups succeeded. The unit ini goes first, then each of the sixteen
            ' slots in order.
            If ActivateChgs = True Then
                Call SendUnitIniToDLL(Unit)
                ' Every slot index from 0 to 15 is sent, including inactive slots, matching the
                ' sixteen sections written to the file.
                For SsIndex = 0 To 15
                    Call SendFileDBtoDLL(Unit, SsIndex)
                Next

            End If

        Catch ex As Exception
            ' Errors are shown to the user and not rethrown, so the caller continues with whatever
            ' text was built before the failure.
            MsgBox("Error In BuildConfig Info - " & ex.ToString & ". Stack trace= " & ex.StackTrace)
        End Try
        ' The same string is returned after success or a caught error. After an early failure it
        ' may hold only part of the [CONTROLLER] section.
        Return UnitCfgInfo

    End Function

#End Region

End Module
