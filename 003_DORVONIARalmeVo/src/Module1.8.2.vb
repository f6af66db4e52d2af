Option Strict Off
Option Explicit On

Imports B310CTRL.clsQUAVOVEXEventLogger
Imports B310CTRL
Imports Microsoft.VisualBasic.Strings
Imports System.Management
Partial Module Module1

    '************************************************************************************************************
    '   Function:   myFileCopy  - code updated from Ver. 4.52
    '   Overview:   Copies files for purposes of data logging
    '   Dependencies:   N/A
    '   Deviations: N/A
    '   Inputs: Both input arguments are strings containing the full path of the source and destination.
    '   Outputs:    True if copy succeeds, False if it fails.
    '   Revision History:
    '   20040625 - Added some code to put the file on disc, when the copy has completed.
    '************************************************************************************************************************
    Public Function myFileCopy(ByVal sPath As String, ByVal sDest As String) As Boolean
        ' False is returned if either the copy or the flush throws. False can therefore come back
        ' after the destination file has already been written.
        myFileCopy = False
        Try
            Microsoft.VisualBasic.FileCopy(sPath, sDest)
            Call FlushFileToDisk(sDest)
            myFileCopy = True
        Catch ex As Exception
            ' The message box blocks the calling thread until it is dismissed, and the log entry
            ' is written only after that.
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, vbCritical, "ERROR:Module1-myFileCopy")
            If EvLogger Is Nothing = False Then
                EvLogger.LogEvent(LogType.ERRMSG, LogTargets.DORVONIA, ex.Message & ex.StackTrace)
            End If
        Finally
        End Try

    End Function

    '*******************************************************************************************************************
    '   Function:    GetLoopSection
    '   Overview:   Gets Loop Section out of a config file
    '   Dependencies:   N/A
    '   Deviations: N/A
    '   Inputs: sUnitSection-String with the contents of the config file, iLoop-Integer indicating which loop section to get
    '   Outputs:    The loop section text, Nothing if the section is not found
    '*******************************************************************************************************************
    Public Function GetLoopSection(ByVal sUnitSection As String, ByVal iLoop As Integer) As String
        Dim inStrLoc, iFound, iEndfound As Integer
        Dim sSearch, sEndSearch As String
        Dim sRtn As String = ""

        Try

            ' Headers always use at least two digits: loop 3 is "[03]" and loop 12 is "[12]".
            If iLoop > 9 Then
                sSearch = "[" & CStr(iLoop) & "]"
            Else
                sSearch = "[0" & CStr(iLoop) & "]"
            End If

            iFound = InStr(sUnitSection, sSearch)
            ' On either not-found path the function exits before the final assignment, so the
            ' caller gets Nothing rather than an empty string.
            If iFound = 0 Then
                MsgBox("Invalid Filename!", vbCritical, "ERROR - Loop Section Not Found") 'Section not found in file, Stop processing.
                Exit Function
            End If

            'Find the end of the loop section "["
            sEndSearch = "["
            inStrLoc = iFound + 1
            ' The section ends at the next "[" after its header. A section with no later "[", such
            ' as the last one in the file, is treated as not found.
            iEndfound = InStr(inStrLoc, sUnitSection, sEndSearch)
            If iEndfound = 0 Then
                'end of section not found
                MsgBox("Invalid Filename!", vbCritical, "ERROR - Loop Section Not Found") 'Section not found in file, Stop processing.
                Exit Function
            End If

            'Strip out the loop section 
            inStrLoc = iFound
            sRtn = Mid(sUnitSection, inStrLoc, iEndfound - iFound)
            ' Skips the four-character header and the two characters after it, normally the line
            ' break. For "[03]\r\nLoopname=TC", character 7 is the "L" of Loopname.
            sRtn = Mid(sRtn, 7)

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, vbCritical, "ERROR:Module1-GetLoopSection")
            If EvLogger Is Nothing = False Then
                EvLogger.LogEvent(LogType.ERRMSG, LogTargets.DORVONIA, ex.Message & ex.StackTrace)
            End If
        Finally

        End Try

        ' After an exception, sRtn holds whatever was assigned before the failure, which is at
        ' least an empty string.
        GetLoopSection = sRtn
    End Function

    Public Const VERSION As String = "BF115 Rev 05.01.0003"


    ''' <summary>
    ''' Copies unit-wide settings from UnitIni(iUnit) to objController(iUnit), then calls SetBioCmd.
    ''' Errors here are only logged, with no message box, unlike the other methods in this module.
    ''' </summary>
    Public Sub SendUnitIniToDLL(ByVal iUnit As Integer)

        Try
            Dim X As Integer

            With objController(iUnit)

                .MainVersion = VERSION

                .UnitName = UnitIni(iUnit).UnitName
                .MixTotalFlow = UnitIni(iUnit).MixFlow
                .GasMixMode = UnitIni(iUnit).GasMixMode
                .GasMixCycleTime = UnitIni(iUnit).GasMixCycleTime
                .GasMixOffTime = UnitIni(iUnit).GasMixOffTime
                .ControllerMode = UnitIni(iUnit).ControlMode
                ' Any nonzero OITLocked value counts as locked.
                If UnitIni(iUnit).OITLocked = 0 Then
                    .OITLocked = False
                Else
                    .OITLocked = True
                End If

                Call SetBioCmd(iUnit)

            End With

        Catch ex As Exception
            If EvLogger Is Nothing = False Then
                EvLogger.LogEvent(LogType.ERRMSG, LogTargets.DORVONIA, ex.Message & ex.StackTrace)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Loads one loop's settings from the unit's file into goLoops(iUnit, iLoop). Each value falls
    ''' back to a default when it is missing or not numeric. An exception stops the load with a
    ''' message box. Values already assigned stay in place, and later ones keep whatever the loop
    ''' held before.
    ''' </summary>
    Public Sub SendFileDBtoDLL(ByVal iUnit As Integer, ByVal iLoop As Integer)
        'Sub: SendFileDBtoDLL
        'Function: Read the control file values into DLL.
        'Inputs: iUnit-Integer indicating which unit is being loaded.
        '        iLoop-Integer indicating which loop is being loaded. EX: iLoop 0, TC.

        Dim iInType As Integer      'Input type
        Dim iLow, iHigh As Integer
        Dim ib, ic, ie, iDeviceNum As Integer    'Temp variables for Int32. ie temp for Enum
        Dim iFound, iEndfound As Integer
        Dim sect(), sFilename, sSearch, sEndSearch As String
        Try

            ' Only loops up to 15 are loaded.
            If iLoop > 15 Then Exit Sub

            ib = 0              'Device. ex. Thermocouple A
            ic = 0              'Module. ex. 4-20 mA Input.
            iDeviceNum = 0      'Output circuit. ex. Relay
            ie = 0              'Temp variables for Enum (Cast through "IE".
            iInType = 0         'Input type. ex. 4-16 MAMPS.

            ' There is one file per unit, for example unit 1 reads D:\Active\CONTROL1.CFG.
            sFilename = "D:\Active\CONTROL" & CStr(iUnit) & ".CFG"
            'Read control file
            Dim s1 As String = ReadTextFile(sFilename)

            'Set up the sections to search
            Dim sLoopSection As String = GetLoopSection(s1, iLoop)

            'Put the Loopname into the DLL
            Dim sVal As String = GetString(sLoopSection, "Loopname")
            goLoops(iUnit, iLoop).LpName = sVal

            '*********************************** INPUT SECTION **********************************************
            '                                                                                           *
            '    INPUT SECTION - Assign inputs to the global LoopIni information                        *
            '                                                                                           *
            '********************************************************************************************
            'Set the input device according to user settings
            'Read from the Active Database.
            sVal = GetString(sLoopSection, "InputDevice")
            If Not IsNumeric(sVal) Then sVal = "0"
            ib = CInt(sVal) 'Get the device number. 0 Is 1st input.

            sVal = GetString(sLoopSection, "InputModule")
            If Not IsNumeric(sVal) Then sVal = "0"
            ic = CInt(sVal) 'Get the Module. ie TC module

            sVal = GetString(sLoopSection, "InputType")
            If Not IsNumeric(sVal) Then sVal = "0"
            ie = CInt(sVal) 'Get the InputType. ie. Thermocouple.

            ' A type of 0, which is also the default for a missing entry, or 255 skips the
            ' assignment. In that case this method leaves the loop's input device untouched.
            If ie = 255 Or ie = 0 Then
            Else
                Dim fTemp As Boolean = goLoops(iUnit, iLoop).AssignInputDev(ic, ib, ie)
            End If

            '*********************************** OUTPUT SECTION **********************************************
            '                                                                                           *
            '    OUTPUT SECTION - Assign outputs to the global LoopIni information                      *
            '                                                                                           *
            '********************************************************************************************
            sVal = GetString(sLoopSection, "OutputADevice")
            If Not IsNumeric(sVal) Then sVal = "0"
            ib = CInt(sVal) 'Get the device. ie relay 1

            sVal = GetString(sLoopSection, "OutputModuleA")
            If Not IsNumeric(sVal) Then sVal = "0"
            ic = CInt(sVal) 'Get the Module. ie TC module

            sVal = GetString(sLoopSection, "OutputTypeA")
            If Not IsNumeric(sVal) Then sVal = "0"
            ie = CInt(sVal) 'Get the OutputType. ie. Relay open

            ' Same rule as the input: type 0 or 255 skips assigning output A.
            If ie = 255 Or ie = 0 Then
            Else
                goLoops(iUnit, iLoop).AssignOutputDevA(ic, ib, ie)
            End If

            sVal = GetString(sLoopSection, "OutputBDevice")
            If Not IsNumeric(sVal) Then sVal = "0"
            ib = CInt(sVal) 'Get the device. ie relay 1

            sVal = GetString(sLoopSection, "OutputModuleB")
            If Not IsNumeric(sVal) Then sVal = "0"
            ic = CInt(sVal) 'Get the Module. ie TC module

            sVal = GetString(sLoopSection, "OutputTypeB")
            If Not IsNumeric(sVal) Then sVal = "0"
            ie = CInt(sVal) 'Get the OutputType. ie. Relay open

            ' Type 0 or 255 skips assigning output B.
            If ie = 255 Or ie = 0 Then
            Else
                goLoops(iUnit, iLoop).AssignOutputDevB(ic, ib, ie)
            End If

            sVal = GetString(sLoopSection, "AuxOutAction")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).AuxOutAction = CType(CInt(sVal), clsB310Loop.Action)

            sVal = GetString(sLoopSection, "AuxOutputDevice")
            If Not IsNumeric(sVal) Then sVal = "0"
            ib = CInt(sVal) 'Get the device. ie relay 1

            sVal = GetString(sLoopSection, "AuxOutputModule")
            If Not IsNumeric(sVal) Then sVal = "0"
            ic = CInt(sVal) 'Get the Module. ie TC module

            sVal = GetString(sLoopSection, "AuxOutType")
            If Not IsNumeric(sVal) Then sVal = "0"
            ie = CInt(sVal) 'Get the OutputType. ie. Relay open

            ' Type 0 or 255 skips assigning the auxiliary output. The aux action above is still
            ' applied either way.
            If ie = 255 Or ie = 0 Then
            Else
                goLoops(iUnit, iLoop).AssignAuxOutDev(ic, ib, ie)
            End If

            '*********************************** CASCADE SECTION ********************************************

            sVal = GetString(sLoopSection, "Units")
            goLoops(iUnit, iLoop).Units = sVal

            'Get the Cascade from info.
            sVal = GetString(sLoopSection, "CascadeFrom")
            ' A missing or non-numeric CascadeFrom becomes -1, not 0 like most other entries.
            If Not IsNumeric(sVal) Then sVal = "-1"
            goLoops(iUnit, iLoop).CascadeFrom = CInt(sVal)

            'Get the Cascade Gain values.
            sVal = GetString(sLoopSection, "CascadeGain")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).CascadeGain = CDbl(sVal)

            'Get the Cascade Linearity value.

            sVal = GetString(sLoopSection, "CascadeLinear")
            If Not IsNumeric(sVal) Then sVal = "1"
            ' Only an exact 1 keeps the loop linear. Any other number is not stored; the unit-wide
            ' DOAgitCascLin value is used instead.
            If CSng(sVal) = 1.0 Then
                goLoops(iUnit, iLoop).CascLinear = True
                goLoops(iUnit, iLoop).CascadeLinearity = 1.0
            Else
                goLoops(iUnit, iLoop).CascLinear = False
                goLoops(iUnit, iLoop).CascadeLinearity = UnitIni(iUnit).DOAgitCascLin
            End If

            'Get the Cascade high limit.
            sVal = GetString(sLoopSection, "CascadeHighLimit")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).CascadeHiLim = CDbl(sVal)

            'Get the Cascade low limit.
            sVal = GetString(sLoopSection, "CascadeLowLimit")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).CascadeLoLim = CDbl(sVal)

            'Get the Cascade offset value.
            sVal = GetString(sLoopSection, "CascadeOffset")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).CascadeOffset = CDbl(sVal)

            'Get the Cascade enable/disable flag.
            sVal = GetString(sLoopSection, "CascadeEnable")
            If Not IsNumeric(sVal) Then sVal = "0"
            ' Flags tested with "> 0" accept any positive number. Those tested with "= 1" below
            ' accept only 1: mAmp0To20, ABSEnable, ABSAudible, DEVEnable and DEVAudible. A file
            ' value of 2 therefore enables this flag but not those.
            If CInt(sVal) > 0 Then
                goLoops(iUnit, iLoop).CascadeEnable = True
            Else
                goLoops(iUnit, iLoop).CascadeEnable = False
            End If

            '*********************************** CONTROL SECTION **********************************************

            sVal = GetString(sLoopSection, "Deadband")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).DeadBand = CDbl(sVal)

            sVal = GetString(sLoopSection, "DGain")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).DGain = CDbl(sVal)

            sVal = GetString(sLoopSection, "Dispnum")
            If Not IsNumeric(sVal) Then sVal = "0"
            ' CInt rounds a fractional entry to a whole number, for example "1.7" gives 2. The
            ' same applies to every CInt read here.
            goLoops(iUnit, iLoop).DisplayNumber = CInt(sVal)

            sVal = GetString(sLoopSection, "DisplayLowLimit")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).DisplayLowLimit = CInt(sVal)

            'Get the display high limit.
            sVal = GetString(sLoopSection, "DisplayHighLimit")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).DisplayHighLimit = CInt(sVal)

            sVal = GetString(sLoopSection, "EnableCalibration")
            If Not IsNumeric(sVal) Then sVal = "0"
            If CInt(sVal) > 0 Then
                goLoops(iUnit, iLoop).EnableCalibration = True
            Else
                goLoops(iUnit, iLoop).EnableCalibration = False
            End If

            sVal = GetString(sLoopSection, "IGain")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).IGain = CDbl(sVal)

            sVal = GetString(sLoopSection, "PWMPeriod")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).PWMPeriod = CInt(sVal)

            ' LoopType must be loaded before the sensitivity step below, which branches on it.
            sVal = GetString(sLoopSection, "LoopType")
            If Not IsNumeric(sVal) Then
                goLoops(iUnit, iLoop).LoopType = clsB310Loop.LpType.UNKNOWN
            Else
                ' CType does not check that the number is a defined LpType member, so an
                ' out-of-range value is stored as it is.
                goLoops(iUnit, iLoop).LoopType = CType(CInt(sVal), clsB310Loop.LpType)  'casting integer as enum value
            End If


            sVal = GetString(sLoopSection, "PWMPeriod")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).PWMPeriod = CInt(sVal)

            sVal = GetString(sLoopSection, "ControlMode")
            If Not IsNumeric(sVal) Then sVal = "0"
            ' ControlMode and OutputAction must both be set before the setpoint limit block, which
            ' reads them.
            goLoops(iUnit, iLoop).ControlMode = CType(CInt(sVal), clsB310Loop.ContMode)

            sVal = GetString(sLoopSection, "NormConst")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).NormConst = CDbl(sVal)

            sVal = GetString(sLoopSection, "OnModeScale")
            If Not IsNumeric(sVal) Then sVal = "100.0"
            goLoops(iUnit, iLoop).OnModeScale = CDbl(sVal)

            sVal = GetString(sLoopSection, "OutputAction")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).OutputAction = CType(CInt(sVal), clsB310Loop.Action)

            sVal = GetString(sLoopSection, "OutputMult")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).OutputMult = CDbl(sVal)

            sVal = GetString(sLoopSection, "PGain")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).PGain = CDbl(sVal)

            sVal = GetString(sLoopSection, "Primary1")
            If Not IsNumeric(sVal) Then sVal = "0"
            If CInt(sVal) > 0 Then
                goLoops(iUnit, iLoop).Primary = True
            Else
                goLoops(iUnit, iLoop).Primary = False
            End If

            sVal = GetString(sLoopSection, "PumpAsgn")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).PumpAssign = CInt(sVal)

            sVal = GetString(sLoopSection, "FilterBand")
            ' With Option Strict Off the integer default is turned back into the string "0" before
            ' CSng reads it.
            If Not IsNumeric(sVal) Then sVal = CInt(0)
            goLoops(iUnit, iLoop).FilterBand = CSng(sVal)  'casting to singles

            sVal = GetString(sLoopSection, "FilterGain")
            If Not IsNumeric(sVal) Then sVal = CDbl(1)
            goLoops(iUnit, iLoop).FilterGain = CSng(sVal)  'casting to singles

            sVal = GetString(sLoopSection, "AgitBoostStart")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).AgitBoostStart = CDbl(sVal)

            sVal = GetString(sLoopSection, "AgitBoostInc")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).AgitBoostInc = CDbl(sVal)

            sVal = GetString(sLoopSection, "InputOffset")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).InputOffset = CInt(sVal)


            '*********************************** CALIBRATION SECTION **********************************************

            sVal = GetString(sLoopSection, "CalSpanGain")
            If Not IsNumeric(sVal) Then sVal = "1"
            goLoops(iUnit, iLoop).CalSpanGain = CDbl(sVal)

            sVal = GetString(sLoopSection, "ZeroStandard")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).ZeroStandard = CDbl(sVal)

            sVal = GetString(sLoopSection, "Sensitivity")
            If Not IsNumeric(sVal) Then
                sVal = "0"
            End If

            'The sensitivity is kept by the loop for loop type 15, otherwise by the hardware module.
            If goLoops(iUnit, iLoop).LoopType = CType(15, clsB310Loop.LpType) Then
                goLoops(iUnit, iLoop).Sensitivity = CSng(sVal)
            Else
                Dim oHdwModule As clsB310HdwModule = objController(iUnit).HdwModules(2)
                If Not oHdwModule Is Nothing Then oHdwModule.ProbeSensitivity(iLoop) = CSng(sVal)
            End If

            sVal = GetString(sLoopSection, "mAmp0To20")
            If Not IsNumeric(sVal) Then sVal = "0"
            If CInt(sVal) = 1 Then
                goLoops(iUnit, iLoop).mAmp0To20 = True
            Else
                goLoops(iUnit, iLoop).mAmp0To20 = False
            End If

            sVal = GetString(sLoopSection, "CalFlowRate")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).PumpCalFlowRate = CDbl(sVal)

            sVal = GetString(sLoopSection, "TotalFlowRate")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).PumpTotalFlowRate = CDbl(sVal)

            '*********************************** START ENABLE SECTION *************************************

            sVal = GetString(sLoopSection, "OnModeScale")
            If Not IsNumeric(sVal) Then sVal = "100"
            goLoops(iUnit, iLoop).OnModeScale = CDbl(sVal)

            sVal = GetString(sLoopSection, "ABSEnable")
            If Not IsNumeric(sVal) Then sVal = "0"
            If CInt(sVal) = 1 Then
                goLoops(iUnit, iLoop).ABSEnable = True
            Else
                goLoops(iUnit, iLoop).ABSEnable = False
            End If

            sVal = GetString(sLoopSection, "ABSAudible")
            If Not IsNumeric(sVal) Then sVal = "0"
            If CInt(sVal) = 1 Then
                goLoops(iUnit, iLoop).ABSAudible = True
            Else
                goLoops(iUnit, iLoop).ABSAudible = False
            End If

            sVal = GetString(sLoopSection, "DEVLow")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).DEVLowLimit = CDbl(sVal)

            sVal = GetString(sLoopSection, "DEVHigh")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).DEVHighLimit = CDbl(sVal)

            sVal = GetString(sLoopSection, "DEVEnable")
            If Not IsNumeric(sVal) Then sVal = "0"
            If CInt(sVal) = 1 Then
                goLoops(iUnit, iLoop).DEVEnable = True
            Else
                goLoops(iUnit, iLoop).DEVEnable = False
            End If

            sVal = GetString(sLoopSection, "DEVAudible")
            If Not IsNumeric(sVal) Then sVal = "0"
            If CInt(sVal) = 1 Then
                goLoops(iUnit, iLoop).DEVAudible = True
            Else
                goLoops(iUnit, iLoop).DEVAudible = False
            End If

            sVal = GetString(sLoopSection, "DecimalPlaces")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).DecimalPlaces = CInt(sVal)
            ' DecimalPlaces is stored in two places, on the loop and in gLoopFormat, and both must
            ' stay in step.
            gLoopFormat(iUnit, iLoop) = CInt(sVal)

            sVal = GetString(sLoopSection, "Active")
            If Not IsNumeric(sVal) Then sVal = "0"
            If CInt(sVal) > 0 Then
                goLoops(iUnit, iLoop).Active = True
            Else
                goLoops(iUnit, iLoop).Active = False
            End If

            ' In control mode 2 the file's setpoint limits are not read. Limits are fixed at -100
            ' to 100 when OutputAction is above 1, otherwise 0 to 100. In other modes a missing
            ' high limit defaults to 1200.
            If goLoops(iUnit, iLoop).ControlMode <> 2 Then
                sVal = GetString(sLoopSection, "SetpointHighLimit")
                If Not IsNumeric(sVal) Then sVal = "1200"
                Call ChangeSetHighLimit(iUnit, iLoop, CDbl(sVal))

                sVal = GetString(sLoopSection, "SetpointLowLimit")
                If Not IsNumeric(sVal) Then sVal = "0"
                Call ChangeSetLowLimit(iUnit, iLoop, CDbl(sVal))
            Else
                If goLoops(iUnit, iLoop).OutputAction > 1 Then
                    goLoops(iUnit, iLoop).SPHighLimit = 100
                    goLoops(iUnit, iLoop).SPLowLimit = -100
                Else
                    goLoops(iUnit, iLoop).SPHighLimit = 100
                    goLoops(iUnit, iLoop).SPLowLimit = 0
                End If

            End If

            ' The setpoint is loaded only after its limits have been set.
            sVal = GetString(sLoopSection, "Setpoint")
            If Not IsNumeric(sVal) Then sVal = "0"
            goLoops(iUnit, iLoop).SetPoint = CDbl(sVal)

            sVal = GetString(sLoopSection, "ABSLow")
            If Not IsNumeric(sVal) Then sVal = "0"
            Call ChangeAlarmABSLowLimit(iUnit, iLoop, CDbl(sVal))

            sVal = GetString(sLoopSection, "ABSHigh")
            If Not IsNumeric(sVal) Then sVal = "0"
            Call ChangeAlarmABSHighLimit(iUnit, iLoop, CDbl(sVal))

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, vbCritical, "ERROR:Module1-SendDBtoDLL")
            If EvLogger Is Nothing = False Then
                EvLogger.LogEvent(LogType.ERRMSG, LogTargets.DORVONIA, ex.Message & ex.StackTrace)
            End If
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Replaces one value in a loop section of the unit's file and rewrites the whole file. A
    ''' missing section or key ends the sub without any message, after the audit entry has already
    ''' been logged.
    ''' </summary>
    Public Sub SaveDBValue(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal sSection As String, ByVal sValue As String, ByVal Flush As Boolean)
        'Sub: SaveDBValue
        'Function: Save QUAVOVEX Database values.
        'Inputs: iUnit-Int, unit to save to. 
        '        iLoop-Int, Loop 1-17.
        '        sSection-String, name of the value to save in the loop section.
        '        sValue-Value to save. Converted to string earlier.

        Dim lSTp1, lStrEnd, iStr2, lSTp2, lEQpos, lSTp4, lStr3End, lSTp3, lSEnd, inEQPos As Long
        Dim iVariableNumber As Integer
        Dim iPwrUp As Integer           'File power cycle number
        Dim sIPVersion As String        'Name of true PSOC version of file
        Dim sOPVersion As String        'Name of spoof PSOC version of file
        Dim SIPSav As String
        Dim iBeginStr As Long           '/* String search begin location */
        Dim iEndStr As Long             '/* String search end location */
        Dim iTemp, idx As Long
        Dim iEnum As Integer
        Dim sFilename As String
        Dim sSearch, sEndSearch As String
        Dim sTempVal As Integer
        Dim s(0 To 10) As String
        Dim s1 As String
        Dim iblen As Long
        Dim sSearchEnd As String = vbCrLf

        Try
            ' Only units up to 2 are saved. Higher numbers return before the audit entry.
            If iUnit > 2 Then Exit Sub

            'Add audit trail.
            If EvLogger Is Nothing = False Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.FUNCTION_TRACE, clsQUAVOVEXEventLogger.LogTargets.DORVONIA, "SaveDBValue - " & sSection & " " & sValue & ".")
            End If

            sFilename = "D:\Active\CONTROL" & CStr(iUnit) & ".CFG"

            'Read control file
            s(0) = ReadTextFile(sFilename)

            'Determine loop section and devices to read.
            'Set up the sections to search

            If iLoop > 9 Then
                sSearch = "[" & CStr(iLoop) & "]"
            Else
                sSearch = "[0" & CStr(iLoop) & "]"
            End If

            sEndSearch = "["

            ' Text comparison, so the section header matches regardless of case.
            iBeginStr = InStr(1, s(0), sSearch, CompareMethod.Text)
            If iBeginStr <= 0 Then
                Exit Sub
            End If
            lStrEnd = InStr(CInt(iBeginStr + 1), s(0), sEndSearch, CompareMethod.Text)
            If lStrEnd <= iBeginStr Then
                Exit Sub
            End If

            ' Splits the file into three parts. s(1) is the text before the section, s(10) is the
            ' section up to the next "[", and s(6) runs from that "[" to the end. Only s(10) is
            ' edited before the three are joined again.
            s(10) = Mid(s(0), CInt(iBeginStr), CInt(lStrEnd - iBeginStr))
            s(1) = Mid(s(0), 1, CInt(iBeginStr - 1))
            s(6) = Mid(s(0), CInt(lStrEnd))

            sEndSearch = vbCrLf

            ' The first occurrence of sSection anywhere in the section text is the one replaced.
            ' The name must not appear earlier in the section inside another key or value, and
            ' case is ignored.
            lSTp2 = InStr(1, s(10), sSection, CompareMethod.Text)
            If lSTp2 <= 0 Then
                Exit Sub
            End If

            lEQpos = InStr(CInt(lSTp2), s(10), "=", CompareMethod.Text)
            If lEQpos <= lSTp2 Then
                Exit Sub
            End If
            lSTp4 = InStr(CInt(lEQpos + 1), s(10), sEndSearch, CompareMethod.Text)
            If lStrEnd <= lEQpos Then
                Exit Sub
            End If

            ' Keeps everything through "=" and everything from the line break on, so only the old
            ' value is swapped. "Setpoint=37.0\r\n" with sValue "38.5" becomes
            ' "Setpoint=38.5\r\n".
            s(2) = Mid(s(10), 1, CInt(lEQpos))
            s(4) = Mid(s(10), CInt(lSTp4))
            s(8) = s(2) & sValue & s(4)

            'Strip out the old data, insert the new data, rewrite it.
            s(9) = s(1) & s(8) & s(6)
            'write file to disc.
            Call WriteTextFile(sFilename, s(9), Flush)

            ' This exit entry is written only when the file was rewritten.
            If EvLogger Is Nothing = False Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.FUNCTION_TRACE, clsQUAVOVEXEventLogger.LogTargets.DORVONIA, "Exit SaveDBValue")
            End If


        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, vbCritical, "ERROR:Module1-SaveDBValue")
            If EvLogger Is Nothing = False Then
                EvLogger.LogEvent(LogType.ERRMSG, LogTargets.DORVONIA, ex.Message & ex.StackTrace)
            End If
        Finally
        End Try

    End Sub


End Module
