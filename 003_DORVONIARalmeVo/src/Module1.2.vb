Option Strict Off
Option Explicit On 

Imports B310CTRL
Imports System.IO.File

Partial Module Module1

    ''' <summary>
    ''' Reports every failure to the user itself rather than throwing, so a caller cannot tell a
    ''' full load from a partial one. iUnit selects the row in UnitIni, goLoops and gLoopFormat.
    ''' Loops saved before a failure stay saved.
    ''' </summary>
    Public Sub LoadConfigFile(ByVal sFile As String, ByVal iUnit As Integer, ByVal Prog As System.Windows.Forms.ProgressBar)

        Try

            Dim i, j, K, KK, L, lastByte, lastL As Integer
            Dim temp As String = ""
            Dim controllerStart As Integer = 0
            Dim section1 As String = ""
            Dim sEndMark As String = ""
            ' Holds whichever section header is being searched for. It is declared Object but only
            ' ever holds strings here, and Option Strict Off lets InStr, concatenation and MsgBox
            ' use it directly.
            Dim controllerEnd As Object = ""
            Dim FileText As String = ""
            Dim Language As Integer = 0
            Dim currLoop As Integer = 0

            Try

                'FAIL SAFE CHECK
                If Dir(sFile) = "" Then
                    MsgBox("Cannot load file " & sFile & ".", KEY_NOTIFY, "ERROR - LoadConfigFile")
                    Exit Sub
                End If

                ' Every loop of this unit is marked as having no type before the file is read, and
                ' this reset stays in place even when a later step aborts the load.
                For K = 0 To 31
                    goLoops(iUnit, K).LoopType = LT_NONE
                Next K

                FileText = ReadTextFile(sFile)

                '_________________________________________________________________________________________
                '___START CONTROLLER SECTION______________________________________________________________

                controllerEnd = "[Unit]"
                ' InStr is 1-based and returns 0 when the text is absent. Only the first
                ' occurrence of the header counts.
                controllerStart = InStr(FileText, controllerEnd)
                If controllerStart = 0 Then
                    MsgBox("Cannot find section " & controllerEnd & " in file " & sFile & ".", KEY_NOTIFY, "ERROR - Loop Section Not Found")
                    Exit Sub
                End If

                sEndMark = "[Loop"

                ' The controller block ends where the first "[Loop" text starts, so it must come
                ' before every loop section. If a loop header came first, the length passed to Mid
                ' below would be negative and Mid would raise an error.
                lastByte = InStr(FileText, sEndMark)
                If lastByte = 0 Then
                    MsgBox("Did not find end of section.", KEY_NOTIFY, "ERROR - Loop Section Not Found")
                    Exit Sub
                End If

                ' Takes the text from the header's first character up to, but not including, the
                ' end marker. For example, a header at 1 and "[Loop" at 120 give 119 characters.
                section1 = Mid(FileText, controllerStart, lastByte - controllerStart)
                section1 = Mid(section1, 9)  ' remove the "[sectionname]" from the temp string.

                'UnitName
                Dim Value1 As String = GetString(section1, "UnitName")
                ' GetString is given only the sliced block, so a key of the same name in a loop
                ' section cannot be picked up for the unit.
                UnitIni(iUnit).UnitName = Value1

                'Control Mode
                Value1 = GetString(section1, "ControlMode")
                UnitIni(iUnit).ControlMode = Value1

                'Language 
                Value1 = GetString(section1, "Language")

                ' Loops are numbered 0 to 31 in code but 1 to 32 in the file headers.
                For currLoop = 0 To 31
                    Prog.PerformStep()

                    ' Headers below 10 are zero-padded to two digits: currLoop 8 builds "[Loop09]"
                    ' and currLoop 9 builds "[Loop10]".
                    If currLoop > 8 Then
                        controllerEnd = "[Loop" & CStr(currLoop + 1) & "]"
                    Else
                        controllerEnd = "[Loop0" & CStr(currLoop + 1) & "]"
                    End If

                    ' Searches the whole file each time, not from the previous section's end. Only
                    ' the first occurrence of a header counts, and the next header must lie after
                    ' this one for the slice length below to be non-negative.
                    controllerStart = InStr(FileText, controllerEnd)

                    If controllerStart = 0 Then
                        ' The message shows the 0-based index, which is one less than the number
                        ' in the missing header.
                        MsgBox("Cannot find loop section for loop " & CStr(currLoop) & ".", KEY_NOTIFY, "ERROR - Loop Section Not Found")
                        Exit Sub
                    End If

                    'Find the terminator for the section
                    'and get everything before the terminator.

                    lastL = currLoop + 1

                    ' The block ends at the following loop's header, or at "[END]" for the last
                    ' loop. currLoop 7 gives lastL 8 and "[Loop09]", currLoop 8 gives "[Loop10]",
                    ' and currLoop 31 gives "[END]".
                    If lastL > 31 Then
                        sEndMark = "[END]"
                    ElseIf lastL > 8 Then
                        sEndMark = "[Loop" & CStr(lastL + 1) & "]"
                    Else
                        sEndMark = "[Loop0" & CStr(lastL + 1) & "]"
                    End If

                    lastByte = InStr(FileText, sEndMark)

                    If lastByte = 0 Then
                        MsgBox("cannot find end of loop section.", KEY_NOTIFY, "ERROR - Loop Section Not Found")
                        Exit Sub
                    End If

                    ' Same slicing as for the controller block. An end mark found before its
                    ' header makes the length negative, and the exception Mid raises is caught
                    ' below.
                    section1 = Mid(FileText, controllerStart, lastByte - controllerStart)
                    section1 = Mid(section1, 11)  ' remove the "[sectionname]" from the temp string.
                    '______________________________________________________________________________________

                    Value1 = GetString(section1, "Active")

                    ' CInt throws on text that is not numeric, which abandons this loop and all
                    ' later ones through the catch below. Any numeric value other than 1, such as
                    ' 0 or 2, takes the inactive branch.
                    If CInt(Value1) = 1 Then  'Loop is active

                        Value1 = GetString(section1, "LoopName")
                        ' The file key and the stored name are not always the same text: here, and
                        ' also for CascadeHiLim, DeadBand, DispHighLimit and DispNum. A rename on
                        ' one side changes only that side's string.
                        SaveDBValue(iUnit, currLoop, "Loopname", Value1, False)

                        Value1 = GetString(section1, "AuxOutAction")
                        SaveDBValue(iUnit, currLoop, "AuxOutAction", Value1, False)
                        Value1 = GetString(section1, "AuxOutputDevice")
                        SaveDBValue(iUnit, currLoop, "AuxOutputDevice", Value1, False)
                        ' These CInt conversions run after the save, so a non-numeric device,
                        ' module or type number is already stored when the exception aborts the
                        ' load.
                        KK = CInt(Value1)
                        Value1 = GetString(section1, "AuxOutputModule")
                        SaveDBValue(iUnit, currLoop, "AuxOutputModule", Value1, False)
                        J = CInt(Value1)
                        Value1 = GetString(section1, "AuxOutType")
                        SaveDBValue(iUnit, currLoop, "AuxOutType", Value1, False)
                        L = CInt(Value1)
                        If L = 0 Or L = 255 Then
                        Else
                        End If

                        Value1 = GetString(section1, "CalSpanGain")
                        SaveDBValue(iUnit, currLoop, "CalSpanGain", Value1, False)

                        Value1 = GetString(section1, "CascadeFrom")
                        SaveDBValue(iUnit, currLoop, "CascadeFrom", Value1, False)

                        Value1 = GetString(section1, "CascadeGain")
                        SaveDBValue(iUnit, currLoop, "CascadeGain", Value1, False)

                        Value1 = GetString(section1, "CascadeHiLim")
                        SaveDBValue(iUnit, currLoop, "CascadeHighLimit", Value1, False)

                        Value1 = GetString(section1, "CascadeLoLim")
                        SaveDBValue(iUnit, currLoop, "CascadeLowLimit", Value1, False)

                        Value1 = GetString(section1, "CascadeLinear")
                        SaveDBValue(iUnit, currLoop, "CascadeLinear", Value1, False)

                        Value1 = GetString(section1, "CascadeEnable")
                        ' The file's CascadeEnable value is read, but the stored value is always
                        ' "0", so the file's setting never reaches the store.
                        SaveDBValue(iUnit, currLoop, "CascadeEnable", "0", False)

                        Value1 = GetString(section1, "CascadeOffset")
                        SaveDBValue(iUnit, currLoop, "CascadeOffset", Value1, False)

                        Value1 = GetString(section1, "ControlMode")
                        SaveDBValue(iUnit, currLoop, "ControlMode", Value1, False)

                        Value1 = GetString(section1, "DeadBand")
                        SaveDBValue(iUnit, currLoop, "Deadband", Value1, False)

                        Value1 = GetString(section1, "DecimalPlaces")
                        SaveDBValue(iUnit, currLoop, "DecimalPlaces", Value1, False)
                        ' gLoopFormat gets the same number as an integer. Non-numeric
                        ' DecimalPlaces text is saved first and then aborts the load at this
                        ' conversion.
                        gLoopFormat(iUnit, currLoop) = CInt(Value1)

                        Value1 = GetString(section1, "DGain")
                        SaveDBValue(iUnit, currLoop, "DGain", Value1, False)

                        Value1 = GetString(section1, "EnableCalibration")
                        ' Any text other than exactly "1" is stored as "0".
                        If Value1 = "1" Then Value1 = "1" Else Value1 = "0"
                        SaveDBValue(iUnit, currLoop, "EnableCalibration", Value1, False)

                        Value1 = GetString(section1, "IGain")
                        SaveDBValue(iUnit, currLoop, "IGain", Value1, False)


                        Value1 = GetString(section1, "InputOffset")
                        SaveDBValue(iUnit, currLoop, "InputOffset", Value1, False)


                        Value1 = GetString(section1, "InputModule")
                        SaveDBValue(iUnit, currLoop, "InputModule", Value1, False)
                        J = CInt(Value1)

                        Value1 = GetString(section1, "InputType")
                        SaveDBValue(iUnit, currLoop, "InputType", Value1, False)
                        ' K no longer drives the reset loop here, so reusing it for InputType is
                        ' harmless.
                        K = CInt(Value1)


                        Value1 = GetString(section1, "InputDevice")
                        SaveDBValue(iUnit, currLoop, "InputDevice", Value1, False)
                        I = CInt(Value1)

                        Value1 = GetString(section1, "LoopType")
                        SaveDBValue(iUnit, currLoop, "LoopType", Value1, False)

                        Value1 = GetString(section1, "PumpAsgn")
                        SaveDBValue(iUnit, currLoop, "PumpAsgn", Value1, False)

                        Value1 = GetString(section1, "NormConst")
                        SaveDBValue(iUnit, currLoop, "NormConst", Value1, False)


                        Value1 = GetString(section1, "OutputAction")
                        SaveDBValue(iUnit, currLoop, "OutputAction", Value1, False)
                        Value1 = GetString(section1, "OutputADevice")
                        SaveDBValue(iUnit, currLoop, "OutputADevice", Value1, False)
                        KK = CInt(Value1)
                        Value1 = GetString(section1, "OutputModuleA")
                        SaveDBValue(iUnit, currLoop, "OutputModuleA", Value1, False)
                        J = CInt(Value1)
                        Value1 = GetString(section1, "OutputTypeA")
                        SaveDBValue(iUnit, currLoop, "OutputTypeA", Value1, False)
                        L = CInt(Value1)

                        Value1 = GetString(section1, "OutputMult")
                        SaveDBValue(iUnit, currLoop, "OutputMult", Value1, False)
                        Value1 = GetString(section1, "OutputBDevice")
                        SaveDBValue(iUnit, currLoop, "OutputBDevice", Value1, False)
                        KK = CInt(Value1)
                        Value1 = GetString(section1, "OutputModuleB")
                        SaveDBValue(iUnit, currLoop, "OutputModuleB", Value1, False)
                        J = CInt(Value1)
                        Value1 = GetString(section1, "OutputTypeB")
                        SaveDBValue(iUnit, currLoop, "OutputTypeB", Value1, False)
                        L = CInt(Value1)

                        Value1 = GetString(section1, "PGain")
                        SaveDBValue(iUnit, currLoop, "PGain", Value1, False)

                        Value1 = GetString(section1, "Primary1")
                        SaveDBValue(iUnit, currLoop, "Primary1", Value1, False)

                        Value1 = GetString(section1, "PWMPeriod")
                        SaveDBValue(iUnit, currLoop, "PWMPeriod", Value1, False)

                        Value1 = GetString(section1, "Sensitivity")
                        SaveDBValue(iUnit, currLoop, "Sensitivity", Value1, False)

                        Value1 = GetString(section1, "SetptHighLimit")
                        ' Setpoint limits go through ChangeSetHighLimit rather than SaveDBValue.
                        ' Text that IsNumeric rejects falls back to 1200, and numeric text is
                        ' converted with CSng.
                        If IsNumeric(Value1) Then
                            ChangeSetHighLimit(iUnit, currLoop, CSng(Value1))
                        Else
                            ChangeSetHighLimit(iUnit, currLoop, 1200) ' 3.5V
                        End If


                        Value1 = GetString(section1, "SetptLowLimit")
                        ' Same check as the high limit, with a fallback of 0.
                        If IsNumeric(Value1) Then
                            ChangeSetLowLimit(iUnit, currLoop, CSng(Value1))
                        Else
                            ChangeSetLowLimit(iUnit, currLoop, 0) ' EU
                        End If


                        Value1 = GetString(section1, "DispHighLimit")
                        SaveDBValue(iUnit, currLoop, "DisplayHighLimit", Value1, False)
                        Value1 = GetString(section1, "DispLowLimit")
                        SaveDBValue(iUnit, currLoop, "DisplayLowLimit", Value1, False)

                        Value1 = GetString(section1, "ZeroStandard")
                        SaveDBValue(iUnit, currLoop, "ZeroStandard", Value1, False)

                        Value1 = GetString(section1, "Setpoint")
                        SaveDBValue(iUnit, currLoop, "Setpoint", Value1, False)

                        Value1 = GetString(section1, "Units")
                        SaveDBValue(iUnit, currLoop, "Units", Value1, False)

                        Value1 = GetString(section1, "DispNum")
                        SaveDBValue(iUnit, currLoop, "Dispnum", Value1, False)


                        Value1 = GetString(section1, "mAmp0To20")
                        SaveDBValue(iUnit, currLoop, "mAmp0To20", Value1, False)

                        Value1 = GetString(section1, "CalFlowRate")
                        ' CalFlowRate and TotalFlowRate are read but always stored as "0", like
                        ' CascadeEnable above.
                        SaveDBValue(iUnit, currLoop, "CalFlowRate", "0", False)

                        Value1 = GetString(section1, "TotalFlowRate")
                        SaveDBValue(iUnit, currLoop, "TotalFlowRate", "0", False)


                        Value1 = GetString(section1, "Active")
                        ' Stores the Active text exactly as read. It already passed the CInt = 1
                        ' test above, so it is numeric.
                        SaveDBValue(iUnit, currLoop, "Active", Value1, False)

                        Value1 = GetString(section1, "AgitBoostStart")
                        SaveDBValue(iUnit, currLoop, "AgitBoostStart", Value1, False)

                        Value1 = GetString(section1, "AgitBoostInc")
                        SaveDBValue(iUnit, currLoop, "AgitBoostInc", Value1, False)

                        Value1 = GetString(section1, "OnModeScale")
                        SaveDBValue(iUnit, currLoop, "OnModeScale", Value1, False)

                        ' Active loops step the bar twice and inactive loops once, so a full load
                        ' advances it between 32 and 64 steps.
                        Prog.PerformStep()

                        Value1 = GetString(section1, "ABSLow")
                        If IsNumeric(Value1) Then
                            ' Absolute alarm limits use the same numeric check as the setpoint
                            ' limits, with fallbacks of 0 for low and 1200 for high.
                            ChangeAlarmABSLowLimit(iUnit, currLoop, CSng(Value1))
                        Else
                            ChangeAlarmABSLowLimit(iUnit, currLoop, 0) ' EU
                        End If

                        Value1 = GetString(section1, "ABSHigh")
                        If IsNumeric(Value1) Then
                            ChangeAlarmABSHighLimit(iUnit, currLoop, CSng(Value1))
                        Else
                            ChangeAlarmABSHighLimit(iUnit, currLoop, 1200) ' 3.5 volts
                        End If

                        Value1 = GetString(section1, "ABSEnable")
                        SaveDBValue(iUnit, currLoop, "ABSEnable", Value1, False)

                        Value1 = GetString(section1, "ABSAudible")
                        SaveDBValue(iUnit, currLoop, "ABSAudible", Value1, False)

                        Value1 = GetString(section1, "DEVLow")
                        SaveDBValue(iUnit, currLoop, "DEVLow", Value1, False)

                        Value1 = GetString(section1, "DEVHigh")
                        SaveDBValue(iUnit, currLoop, "DEVHigh", Value1, False)

                        Value1 = GetString(section1, "DEVEnable")
                        SaveDBValue(iUnit, currLoop, "DEVEnable", Value1, False)

                        Value1 = GetString(section1, "DEVAudible")
                        SaveDBValue(iUnit, currLoop, "DEVAudible", Value1, False)

                        Value1 = GetString(section1, "ShutDown")
                        SaveDBValue(iUnit, currLoop, "ShutDown", Value1, False)

                        'Additional INIs for the trend program.
                        Dim TrendNames(5) As String
                        ' Each name serves both as the key looked up in the file and as the name
                        ' passed to SaveDBValue.
                        TrendNames(0) = "TrendPosition"
                        TrendNames(1) = "TrendColor"
                        TrendNames(2) = "TrendHigh"
                        TrendNames(3) = "TrendLow"
                        TrendNames(4) = "TrendSampleRate"

                        Value1 = GetString(section1, TrendNames(0))
                        SaveDBValue(iUnit, currLoop, TrendNames(0), Value1, False)

                        Value1 = GetString(section1, TrendNames(1))
                        SaveDBValue(iUnit, currLoop, TrendNames(1), Value1, False)

                        Value1 = GetString(section1, TrendNames(2))
                        SaveDBValue(iUnit, currLoop, TrendNames(2), Value1, False)

                        Value1 = GetString(section1, TrendNames(3))
                        SaveDBValue(iUnit, currLoop, TrendNames(3), Value1, False)

                        Value1 = GetString(section1, TrendNames(4))
                        ' True is passed only on the last write for each loop, here and in the
                        ' inactive branch; every earlier write passes False.
                        SaveDBValue(iUnit, currLoop, TrendNames(4), Value1, True)

                    Else ''''Loop is inactive
                        'INACTIVE LOOP Section  ~ Deactive Loop then write to db.
                        SaveDBValue(iUnit, currLoop, "Active", "0", True)

                    End If

                Next currLoop

            Catch ex As Exception
                ' Catches any failure inside the load, including bad CInt or CSng conversions, and
                ' shows only the message. The two steps after this block still run.
                MsgBox(ex.Message, KEY_NOTIFY, "ERROR - LoadConfigFile")
                ' Writes to the log only when EvLogger exists. The message and the stack trace are
                ' joined into one text.
                If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
            End Try

            ' Runs after a completed load or one ended by an exception. It does not run after the
            ' Exit Sub paths above, which leave the sub before reaching here.
            MainForm.ChangeErrorMsg(" ")
            ' Alarms for this unit are cleared only on those same paths.
            ClearActiveAlarms(iUnit)

        Catch ex As Exception
            ' The outer handler catches failures from the inner handler or from the two calls
            ' above. It shows the stack trace as well as the message.
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, KEY_NOTIFY, "ERROR:Module1-LoadConfigFile2")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try

    End Sub

End Module
