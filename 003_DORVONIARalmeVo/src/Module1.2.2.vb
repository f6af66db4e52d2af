' Loads one controller unit's settings from a text configuration file. The whole file is read into
' a string, and each section is cut out as the text between its own header and the next header.
' The unit name and control mode come from the [CONTROLLER] section. Then sixteen [LoopNN]
' sections are visited in order, and each active loop's keys are copied into per-loop storage
' through SaveDBValue and the Change* limit routines. Any missing section or failed conversion
' stops the load early, and values already saved for earlier loops are kept.
Imports B310CTRL

Partial Module Module1

#Region " Declarations and Constants "


    ''' <summary>
    ''' LoadConfigFile uses this value as the last loop number that still has a following [LoopNN]
    ''' header; past it, the end delimiter becomes [END].
    ''' </summary>
    Public Const SPI_SCREENSAVETIMEOUT As Int32 = 15

#End Region

#Region " Methods "

#Region " Logging "

#End Region

#Region " Initialization "

    ''' <summary>
    ''' sFile is the path to read, and iUnit selects the unit row in goLoops, UnitIni and
    ''' gLoopFormat. Prog is stepped once per loop, plus once more for each active loop, so a full
    ''' load takes between 16 and 32 steps.
    ''' </summary>
    Public Sub LoadConfigFile(ByVal sFile As String, ByVal iUnit As Integer, ByVal Prog As ProgressBar)
        Dim EndDel, sData, sSection As String
        Dim sCurrentBatchName As String
        Dim vD As Object
        Dim iTemp, FileNumber, line_item, iDevice As Integer
        Dim module_index As Integer
        Dim itemp1, itemp2 As Integer
        Dim fileprefix As String
        Dim iModule, iType, iUnits As Integer
        Try
            fileprefix = ""
            itemp1 = 0
            EndDel = ""
            itemp2 = 0
            vD = ""
            sData = ""
            sSection = ""
            line_item = 0
            FileNumber = 0
            Try

                ' An empty Dir$ result means the file does not exist. The routine returns here
                ' before any loop state is touched.
                If Dir$(sFile) = "" Then
                    MsgBox("Cannot load file " & sFile & ".", MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, "ERROR - LoadConfigFile")
                    Exit Sub
                End If

                ' Every one of the unit's 16 loops is reset to NotDefined before parsing. If a
                ' later section is missing, the loops that were not reached keep this reset type.
                For line_item = 0 To 15
                    goLoops(iUnit, line_item).LoopType = clsB310Loop.LpType.NotDefined
                Next line_item

                ' The rest of the routine works on this single string. Every section is found with
                ' InStr, so each lookup returns the first match in the whole file.
                sData = ReadTextFile(sFile)

                ' Localize to [CONTROLLER] Section
                vD = "[CONTROLLER]"
                itemp1 = InStr(sData, vD)
                If itemp1 = 0 Then
                    MsgBox("Cannot find section " & vD & " in file " & sFile & ".", MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, "ERROR - Loop Section Not Found")
                    Exit Sub
                End If

                ' The controller section ends at the first "[Loop" text anywhere in the file. If
                ' that text appears before [CONTROLLER], the length passed to Mid is negative, Mid
                ' raises an exception, and the inner Catch handles it.
                EndDel = "[Loop"
                itemp2 = InStr(sData, EndDel)

                If itemp2 = 0 Then
                    MsgBox("Did not find end of section.", MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, "ERROR - Loop Section Not Found")
                    Exit Sub
                End If

                ' This slice starts at the header and stops just before the end delimiter. The
                ' second Mid then drops the slice's first eight characters before keys are looked
                ' up with GetString.
                sSection = Mid(sData, itemp1, itemp2 - itemp1)
                sSection = Mid(sSection, 9)

                sCurrentBatchName = GetString(sSection, "UnitName")
                ' The unit-level name and control mode are stored on UnitIni for this unit, not
                ' through SaveDBValue.
                UnitIni(iUnit).UnitName = sCurrentBatchName

                sCurrentBatchName = GetString(sSection, "ControlMode")
                UnitIni(iUnit).ControlMode = sCurrentBatchName

                sCurrentBatchName = GetString(sSection, "Language")

                ' FileNumber is the zero-based loop index used for storage, while headers are
                ' numbered from 1. Loops are processed strictly in order, so an error stops the
                ' load at the first bad loop.
                For FileNumber = 0 To 15
                    Prog.PerformStep()

                    ' Two-digit headers are built for the loops above index 8. For example, index
                    ' 8 gives "[Loop09]" and index 9 gives "[Loop10]", so the numbers in the file
                    ' must be zero-padded to two digits.
                    If FileNumber > 8 Then

                        vD = "[Loop" & (FileNumber + 1) & "]"
                    Else

                        vD = "[Loop0" & (FileNumber + 1) & "]"
                    End If

                    itemp1 = InStr(sData, vD)
                    If itemp1 = 0 Then
                        MsgBox("Cannot find loop section for loop " & FileNumber & ".", MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, "ERROR - Loop Section Not Found")
                        Exit Sub
                    End If

                    ' line_item is reused here as the one-based loop number, so the end delimiter
                    ' is the header of the next loop. For example, index 7 gives line_item 8 and
                    ' searches for "[Loop09]".
                    line_item = FileNumber + 1

                    ' Only the last loop, index 15 with line_item 16, takes [END] as its
                    ' terminator. Every other loop ends at the following loop's header.
                    If line_item > SPI_SCREENSAVETIMEOUT Then

                        EndDel = "[END]"
                    Else

                        If line_item > 8 Then

                            EndDel = "[Loop" & (line_item + 1) & "]"
                        Else

                            EndDel = "[Loop0" & (line_item + 1) & "]"
                        End If
                    End If

                    itemp2 = InStr(sData, EndDel)

                    If itemp2 = 0 Then
                        MsgBox("cannot find end of loop section.", MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, "ERROR - Loop Section Not Found")
                        Exit Sub
                    End If

                    ' The loop slice begins at its own header, and dropping its first ten
                    ' characters skips past that header text before the keys are read.
                    sSection = Mid(sData, itemp1, itemp2 - itemp1)
                    sSection = Mid(sSection, 11)

                    'this will load common data items
                    sCurrentBatchName = GetString(sSection, "Active")
                    ' CInt raises an exception when Active is empty or non-numeric. Control then
                    ' goes to the inner Catch, and no later loop is loaded.
                    If CInt(sCurrentBatchName) = 1 Then

                        sCurrentBatchName = GetString(sSection, "LoopName")
                        ' In the writes below, the stored name is usually the same as the file
                        ' key. A few differ, such as CascadeHiLim stored as CascadeHighLimit,
                        ' DeadBand as Deadband, DispHighLimit as DisplayHighLimit and DispNum as
                        ' Dispnum.
                        SaveDBValue(iUnit, FileNumber, "Loopname", sCurrentBatchName, False)

                        sCurrentBatchName = GetString(sSection, "AuxOutAction")
                        SaveDBValue(iUnit, FileNumber, "AuxOutAction", sCurrentBatchName, False)

                        sCurrentBatchName = GetString(sSection, "AuxOutputDevice")
                        SaveDBValue(iUnit, FileNumber, "AuxOutputDevice", sCurrentBatchName, False)
                        iDevice = sCurrentBatchName

                        sCurrentBatchName = GetString(sSection, "AuxOutputModule")
                        SaveDBValue(iUnit, FileNumber, "AuxOutputModule", sCurrentBatchName, False)
                        module_index = sCurrentBatchName

                        sCurrentBatchName = GetString(sSection, "AuxOutType")
                        SaveDBValue(iUnit, FileNumber, "AuxOutType", sCurrentBatchName, False)
                        iTemp = sCurrentBatchName

                        If iTemp = 0 Or iTemp = 255 Then
                            'not defined
                        Else

                        End If

                        sCurrentBatchName = GetString(sSection, "CalSpanGain")
                        SaveDBValue(iUnit, FileNumber, "CalSpanGain", sCurrentBatchName, False)

                        sCurrentBatchName = GetString(sSection, "CascadeFrom")

                        SaveDBValue(iUnit, FileNumber, "CascadeFrom", sCurrentBatchName, False)

                        sCurrentBatchName = GetString(sSection, "CascadeGain")
                        SaveDBValue(iUnit, FileNumber, "CascadeGain", sCurrentBatchName, False)

                        sCurrentBatchName = GetString(sSection, "CascadeHiLim")
                        SaveDBValue(iUnit, FileNumber, "CascadeHighLimit", sCurrentBatchName, False)

                        sCurrentBatchName = GetString(sSection, "CascadeLoLim")
                        SaveDBValue(iUnit, FileNumber, "CascadeLowLimit", sCurrentBatchName, False)

                        sCurrentBatchName = GetString(sSection, "CascadeLinear")
                        SaveDBValue(iUnit, FileNumber, "CascadeLinear", sCurrentBatchName, False)

                        sCurrentBatchName = GetString(sSection, "CascadeEnable")
                        ' CascadeEnable is stored as a fixed "0" whatever the file says.
                        ' CalFlowRate and TotalFlowRate further down are handled the same way.
                        SaveDBValue(iUnit, FileNumber, "CascadeEnable", "0", False)

                        sCurrentBatchName = GetString(sSection, "CascadeOffset")
                        SaveDBValue(iUnit, FileNumber, "CascadeOffset", sCurrentBatchName, False)

                        sCurrentBatchName = GetString(sSection, "ControlMode")
                        SaveDBValue(iUnit, FileNumber, "ControlMode", sCurrentBatchName, False)

                        sCurrentBatchName = GetString(sSection, "DeadBand")
                        SaveDBValue(iUnit, FileNumber, "Deadband", sCurrentBatchName, False)

                        sCurrentBatchName = GetString(sSection, "DecimalPlaces")
                        SaveDBValue(iUnit, FileNumber, "DecimalPlaces", sCurrentBatchName, False)
                        ' The decimal places are also kept in gLoopFormat for this unit and loop,
                        ' besides being stored with the other loop values.
                        gLoopFormat(iUnit, FileNumber) = sCurrentBatchName

                        sCurrentBatchName = GetString(sSection, "DGain")
                        SaveDBValue(iUnit, FileNumber, "DGain", sCurrentBatchName, False)

                        sCurrentBatchName = GetString(sSection, "EnableCalibration")

                        ' EnableCalibration is normalized to "0" or "1": any value other than
                        ' exactly "1", including an empty string, is stored as "0".
                        If sCurrentBatchName = "1" Then
                            sCurrentBatchName = "1"
                        Else
                            sCurrentBatchName = "0"
                        End If

                        SaveDBValue(iUnit, FileNumber, "EnableCalibration", sCurrentBatchName, False)

                        sCurrentBatchName = GetString(sSection, "IGain")
                        SaveDBValue(iUnit, FileNumber, "IGain", sCurrentBatchName, False)

                        sCurrentBatchName = GetString(sSection, "InputOffset")
                        SaveDBValue(iUnit, FileNumber, "InputOffset", sCurrentBatchName, False)

                        sCurrentBatchName = GetString(sSection, "InputModule")
                        SaveDBValue(iUnit, FileNumber, "InputModule", sCurrentBatchName, False)
                        iModule = sCurrentBatchName

                        sCurrentBatchName = GetString(sSection, "InputType")
                        SaveDBValue(iUnit, FileNumber, "InputType", sCurrentBatchName, False)
                        iType = sCurrentBatchName

                        sCurrentBatchName = GetString(sSection, "InputDevice")
                        SaveDBValue(iUnit, FileNumber, "InputDevice", sCurrentBatchName, False)
                        iUnits = sCurrentBatchName

                        sCurrentBatchName = GetString(sSection, "LoopType")
                        SaveDBValue(iUnit, FileNumber, "LoopType", sCurrentBatchName, False)

                        sCurrentBatchName = GetString(sSection, "PumpAsgn")
                        SaveDBValue(iUnit, FileNumber, "PumpAsgn", sCurrentBatchName, False)


                        sCurrentBatchName = GetString(sSection, "NormConst")
                        SaveDBValue(iUnit, FileNumber, "NormConst", sCurrentBatchName, False)

                        sCurrentBatchName = GetString(sSection, "OutputAction")
                        SaveDBValue(iUnit, FileNumber, "OutputAction", sCurrentBatchName, False)

                        sCurrentBatchName = GetString(sSection, "OutputADevice")
                        SaveDBValue(iUnit, FileNumber, "OutputADevice", sCurrentBatchName, False)
                        iDevice = sCurrentBatchName
                        sCurrentBatchName = GetString(sSection, "OutputModuleA")
                        SaveDBValue(iUnit, FileNumber, "OutputModuleA", sCurrentBatchName, False)
                        module_index = sCurrentBatchName
                        sCurrentBatchName = GetString(sSection, "OutputTypeA")
                        SaveDBValue(iUnit, FileNumber, "OutputTypeA", sCurrentBatchName, False)
                        iTemp = sCurrentBatchName

                        sCurrentBatchName = GetString(sSection, "OutputMult")
                        SaveDBValue(iUnit, FileNumber, "OutputMult", sCurrentBatchName, False)


                        sCurrentBatchName = GetString(sSection, "OutputBDevice")
                        SaveDBValue(iUnit, FileNumber, "OutputBDevice", sCurrentBatchName, False)
                        iDevice = sCurrentBatchName
                        sCurrentBatchName = GetString(sSection, "OutputModuleB")
                        SaveDBValue(iUnit, FileNumber, "OutputModuleB", sCurrentBatchName, False)
                        module_index = sCurrentBatchName
                        sCurrentBatchName = GetString(sSection, "OutputTypeB")
                        SaveDBValue(iUnit, FileNumber, "OutputTypeB", sCurrentBatchName, False)
                        iTemp = sCurrentBatchName


                        sCurrentBatchName = GetString(sSection, "PGain")
                        SaveDBValue(iUnit, FileNumber, "PGain", sCurrentBatchName, False)

                        sCurrentBatchName = GetString(sSection, "Primary1")


                        SaveDBValue(iUnit, FileNumber, "Primary1", sCurrentBatchName, False)

                        sCurrentBatchName = GetString(sSection, "PWMPeriod")
                        SaveDBValue(iUnit, FileNumber, "PWMPeriod", sCurrentBatchName, False)

                        sCurrentBatchName = GetString(sSection, "Sensitivity")
                        SaveDBValue(iUnit, FileNumber, "Sensitivity", sCurrentBatchName, False)

                        sCurrentBatchName = GetString(sSection, "SetptHighLimit")

                        ' Setpoint limits go through ChangeSetHighLimit and ChangeSetLowLimit
                        ' instead of SaveDBValue. A missing or non-numeric high limit falls back
                        ' to 1200.
                        If IsNumeric(sCurrentBatchName) Then
                            ChangeSetHighLimit(iUnit, FileNumber, CSng(sCurrentBatchName))
                        Else
                            ChangeSetHighLimit(iUnit, FileNumber, 1200)
                        End If

                        sCurrentBatchName = GetString(sSection, "SetptLowLimit")
                        ' A missing or non-numeric low limit falls back to 0, so a loop with
                        ' neither value gets the range 0 to 1200.
                        If IsNumeric(sCurrentBatchName) Then
                            ChangeSetLowLimit(iUnit, FileNumber, CSng(sCurrentBatchName))
                        Else
                            ChangeSetLowLimit(iUnit, FileNumber, 0)
                        End If

                        sCurrentBatchName = GetString(sSection, "DispHighLimit")
                        SaveDBValue(iUnit, FileNumber, "DisplayHighLimit", sCurrentBatchName, False)

                        sCurrentBatchName = GetString(sSection, "DispLowLimit")
                        SaveDBValue(iUnit, FileNumber, "DisplayLowLimit", sCurrentBatchName, False)

                        sCurrentBatchName = GetString(sSection, "ZeroStandard")
                        SaveDBValue(iUnit, FileNumber, "ZeroStandard", sCurrentBatchName, False)

                        sCurrentBatchName = GetString(sSection, "Setpoint")
                        SaveDBValue(iUnit, FileNumber, "Setpoint", sCurrentBatchName, False)


                        sCurrentBatchName = GetString(sSection, "Units")
                        SaveDBValue(iUnit, FileNumber, "Units", sCurrentBatchName, False)


                        sCurrentBatchName = GetString(sSection, "DispNum")
                        SaveDBValue(iUnit, FileNumber, "Dispnum", sCurrentBatchName, False)


                        sCurrentBatchName = GetString(sSection, "mAmp0To20")
                        SaveDBValue(iUnit, FileNumber, "mAmp0To20", sCurrentBatchName, False)

                        sCurrentBatchName = GetString(sSection, "CalFlowRate")
                        SaveDBValue(iUnit, FileNumber, "CalFlowRate", "0", False)


                        sCurrentBatchName = GetString(sSection, "TotalFlowRate")
                        SaveDBValue(iUnit, FileNumber, "TotalFlowRate", "0", False)


                        sCurrentBatchName = GetString(sSection, "Active")
                        SaveDBValue(iUnit, FileNumber, "Active", sCurrentBatchName, False)

                        sCurrentBatchName = GetString(sSection, "AgitBoostStart")
                        SaveDBValue(iUnit, FileNumber, "AgitBoostStart", sCurrentBatchName, False)


                        sCurrentBatchName = GetString(sSection, "AgitBoostInc")
                        SaveDBValue(iUnit, FileNumber, "AgitBoostInc", sCurrentBatchName, False)


                        sCurrentBatchName = GetString(sSection, "OnModeScale")
                        SaveDBValue(iUnit, FileNumber, "OnModeScale", sCurrentBatchName, False)


                        ' This extra step is taken only for active loops, so the amount the bar
                        ' advances per file depends on how many loops are active.
                        Prog.PerformStep()


                        sCurrentBatchName = GetString(sSection, "ABSLow")

                        ' The absolute alarm limits follow the same pattern as the setpoint
                        ' limits: numeric values are applied as Single, otherwise the low limit
                        ' defaults to 0 and the high limit to 1200.
                        If IsNumeric(sCurrentBatchName) Then
                            ChangeAlarmABSLowLimit(iUnit, FileNumber, CSng(sCurrentBatchName))
                        Else
                            ChangeAlarmABSLowLimit(iUnit, FileNumber, 0)
                        End If

                        sCurrentBatchName = GetString(sSection, "ABSHigh")

                        If IsNumeric(sCurrentBatchName) Then
                            ChangeAlarmABSHighLimit(iUnit, FileNumber, CSng(sCurrentBatchName))
                        Else
                            ChangeAlarmABSHighLimit(iUnit, FileNumber, 1200)
                        End If
                        sCurrentBatchName = GetString(sSection, "ABSEnable")
                        SaveDBValue(iUnit, FileNumber, "ABSEnable", sCurrentBatchName, False)


                        sCurrentBatchName = GetString(sSection, "ABSAudible")
                        SaveDBValue(iUnit, FileNumber, "ABSAudible", sCurrentBatchName, False)


                        ' The deviation limits, unlike the absolute ones, are stored as raw
                        ' strings with no numeric check and no default.
                        sCurrentBatchName = GetString(sSection, "DEVLow")
                        SaveDBValue(iUnit, FileNumber, "DEVLow", sCurrentBatchName, False)

                        sCurrentBatchName = GetString(sSection, "DEVHigh")
                        SaveDBValue(iUnit, FileNumber, "DEVHigh", sCurrentBatchName, False)


                        sCurrentBatchName = GetString(sSection, "DEVEnable")
                        SaveDBValue(iUnit, FileNumber, "DEVEnable", sCurrentBatchName, False)

                        sCurrentBatchName = GetString(sSection, "DEVAudible")
                        SaveDBValue(iUnit, FileNumber, "DEVAudible", sCurrentBatchName, False)

                        sCurrentBatchName = GetString(sSection, "ShutDown")
                        SaveDBValue(iUnit, FileNumber, "ShutDown", sCurrentBatchName, False)

                        ' Each trend key name serves as both the key looked up in the file and the
                        ' stored name, so the file keys and the stored names must match exactly.
                        Dim sTemp(5) As String
                        sTemp(0) = "TrendPosition"
                        sTemp(1) = "TrendColor"
                        sTemp(2) = "TrendHigh"
                        sTemp(3) = "TrendLow"
                        sTemp(4) = "TrendSampleRate"

                        sCurrentBatchName = GetString(sSection, sTemp(0))
                        SaveDBValue(iUnit, FileNumber, sTemp(0), sCurrentBatchName, False)

                        sCurrentBatchName = GetString(sSection, sTemp(1))
                        SaveDBValue(iUnit, FileNumber, sTemp(1), sCurrentBatchName, False)

                        sCurrentBatchName = GetString(sSection, sTemp(2))
                        SaveDBValue(iUnit, FileNumber, sTemp(2), sCurrentBatchName, False)

                        sCurrentBatchName = GetString(sSection, sTemp(3))
                        SaveDBValue(iUnit, FileNumber, sTemp(3), sCurrentBatchName, False)

                        sCurrentBatchName = GetString(sSection, sTemp(4))
                        ' Only this final write for an active loop passes True to SaveDBValue;
                        ' every earlier write in the loop passes False.
                        SaveDBValue(iUnit, FileNumber, sTemp(4), sCurrentBatchName, True)


                    Else
                        ' For an inactive loop, only Active = "0" is written, with True as the
                        ' last argument, and the loop's other stored values are left as they were.
                        SaveDBValue(iUnit, FileNumber, "Active", "0", True)
                    End If

                Next FileNumber

            Catch ex As Exception
                ' Parsing and storage failures end up here: the message is shown and the load
                ' stops. Loops saved before the failure keep their new values.
                MsgBox(ex.Message, MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, "ERROR - LoadConfigFile")
                ' The event log entry is written only when an EvLogger instance exists, and it
                ' adds the stack trace to the message.
                If EvLogger IsNot Nothing Then
                    EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ErrorEvent, clsQUAVOVEXEventLogger.LogTargets.Eventlog, ex.Message & ex.StackTrace)
                End If

            End Try


        Catch ex As Exception
            ' This outer handler shows the stack trace in the message box as well, and uses a
            ' different title from the inner handler so the two can be told apart.
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, "ERROR:Module1-LoadConfigFile2")
            If EvLogger IsNot Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ErrorEvent, clsQUAVOVEXEventLogger.LogTargets.Eventlog, ex.Message & ex.StackTrace)
            End If
        Finally

        End Try
    End Sub

#End Region


#End Region

End Module
