Option Strict Off
Option Explicit On
Imports B310CTRL
Partial Module Module1

#Region "Public Constants"


#End Region

#Region "Configuration Files"

    ''' <summary>
    ''' Builds the whole configuration text in memory and writes it in one call. The text is a
    ''' [CONTROLLER] marker, a [Unit] section from UnitIni and MainIni, thirty-two loop sections taken
    ''' from goLoops and the trend settings, then an [END] marker. The labels written here are the
    ''' ones GetString looks up, and several match the field names the Change methods pass to
    ''' SaveDBValue, so renaming a label affects both reading and updating. Errors are reported by
    ''' message box and log and are not rethrown to the caller.
    ''' </summary>
    Public Sub SaveConfigFile(ByVal sFile As String, _
                              ByVal iUnit As Int32, _
                              ByVal PrgBar As ProgressBar)
        Try
            If Dir$(sFile) = "" Then
                'Do Nothing
            Else
                MsgBox("File Already Exists!!!" & vbCrLf, KEY_NOTIFY, ("ERROR:Saving Configuration File"))
            End If
        Catch ex As Exception
            If Not EvLogger Is Nothing Then _
                    EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                    clsQUAVOVEXEventLogger.LogTargets.File, (ex.Message & ex.StackTrace))
        End Try

        Dim sCurr As String
        Dim sPump() As String
        Dim i As Int32
        Dim UnitNumber As Int32 = iUnit
        Try
            i = 0
            sCurr = ""
            ' Holds one text block per loop, indexes 0 to 31. The blocks are joined only after
            ' every section has been built.
            ReDim sPump(31)
            ' An existing file ends the save here, before any text is built, so an existing
            ' configuration is not overwritten; the check above only shows a message and lets
            ' execution continue.
            If Dir$(sFile) <> "" Then
                MsgBox("Filename Already Exists!!!", KEY_NOTIFY, "ERROR-Saving File")
                Exit Sub
            End If

            sCurr = ("[CONTROLLER]" & vbCrLf)
            sCurr = sCurr & "[Unit]" & vbCrLf
            sCurr = sCurr & "UnitName=" & UnitIni(iUnit).UnitName & vbCrLf
            sCurr = sCurr & "UnitType=" & CStr(UnitIni(iUnit).UnitType) & vbCrLf
            sCurr = sCurr & "ControlMode=" & UnitIni(iUnit).ControlMode & vbCrLf
            sCurr = sCurr & "Language=" & MainIni.Language & vbCrLf
            sCurr = sCurr & "SampleTime=" & MainIni.SampleTime & vbCrLf

            'SAVE LOOP VALUES
            PrgBar.Value = 0
            ' Each pass builds one loop section, and the progress bar advances one step per loop,
            ' 32 steps in all.
            i = 0
            Do
                PrgBar.PerformStep()
                Dim sVal(31) As String
                ' Section headers are numbered from 1 and padded to two digits: i = 0 gives
                ' [Loop01], i = 8 gives [Loop09], i = 9 gives [Loop10], and i = 31 gives [Loop32].
                If i > 8 Then
                    sPump(i) = "[Loop" & CStr(i + 1) & "]" & vbCrLf 'QUAVOVEX Pump Record
                Else
                    sPump(i) = "[Loop0" & CStr(i + 1) & "]" & vbCrLf 'QUAVOVEX Pump Record
                End If

                'WRITE LOOP FIELD INFO
                sPump(i) = sPump(i) & "LoopName=" & goLoops(UnitNumber, i).LpName & vbCrLf
                sPump(i) = sPump(i) & "Setpoint=" & CStr(goLoops(UnitNumber, i).SetPoint) & vbCrLf
                sPump(i) = sPump(i) & "Units=" & goLoops(UnitNumber, i).Units & vbCrLf
                sPump(i) = sPump(i) & "DispNum=" & CStr(goLoops(UnitNumber, i).DisplayNumber) & vbCrLf
                ' Booleans are written as 1 or 0 rather than True or False, and every flag below
                ' follows the same pattern.
                If goLoops(UnitNumber, i).Active = True Then
                    sPump(i) = sPump(i) & "Active=" & "1" & vbCrLf
                Else
                    sPump(i) = sPump(i) & "Active=" & "0" & vbCrLf
                End If
                sPump(i) = sPump(i) & "AuxOutAction=" & CStr(goLoops(UnitNumber, i).AuxOutAction) & vbCrLf
                sPump(i) = sPump(i) & "AuxOutputDevice=" & CStr(goLoops(UnitNumber, i).AuxOutputDevice) & vbCrLf
                sPump(i) = sPump(i) & "AuxOutputModule=" & CStr(goLoops(UnitNumber, i).AuxOutputModule) & vbCrLf
                sPump(i) = sPump(i) & "AuxOutType=" & CStr(goLoops(UnitNumber, i).AuxOutType) & vbCrLf
                sPump(i) = sPump(i) & "CalFlowRate=" & CStr(goLoops(UnitNumber, i).PumpCalFlowRate) & vbCrLf
                sPump(i) = sPump(i) & "CalSpanGain=" & CStr(goLoops(UnitNumber, i).CalSpanGain) & vbCrLf
                sPump(i) = sPump(i) & "CascadeFrom=" & CStr(goLoops(UnitNumber, i).CascadeFrom) & vbCrLf
                If goLoops(UnitNumber, i).CascadeEnable = True Then
                    sPump(i) = sPump(i) & "CascadeEnable=" & "1" & vbCrLf
                Else
                    sPump(i) = sPump(i) & "CascadeEnable=" & "0" & vbCrLf
                End If
                sPump(i) = sPump(i) & "CascadeGain=" & CStr(goLoops(UnitNumber, i).CascadeGain) & vbCrLf
                If goLoops(UnitNumber, i).CascLinear = True Then
                    sPump(i) = sPump(i) & "CascadeLinear=" & "1" & vbCrLf
                Else
                    sPump(i) = sPump(i) & "CascadeLinear=" & "0" & vbCrLf
                End If
                sPump(i) = sPump(i) & "CascadeHiLim=" & CStr(goLoops(UnitNumber, i).CascadeHiLim) & vbCrLf
                sPump(i) = sPump(i) & "CascadeLoLim=" & CStr(goLoops(UnitNumber, i).CascadeLoLim) & vbCrLf
                sPump(i) = sPump(i) & "CascadeOffset=" & CStr(goLoops(UnitNumber, i).CascadeOffset) & vbCrLf
                sPump(i) = sPump(i) & "ControlMode=" & CStr(goLoops(UnitNumber, i).ControlMode) & vbCrLf
                sPump(i) = sPump(i) & "DeadBand=" & CStr(goLoops(UnitNumber, i).DeadBand) & vbCrLf
                sPump(i) = sPump(i) & "DecimalPlaces=" & CStr(goLoops(UnitNumber, i).DecimalPlaces) & vbCrLf
                sPump(i) = sPump(i) & "DispHighLimit=" & CStr(goLoops(UnitNumber, i).DisplayHighLimit) & vbCrLf
                sPump(i) = sPump(i) & "DispLowLimit=" & CStr(goLoops(UnitNumber, i).DisplayLowLimit) & vbCrLf
                sPump(i) = sPump(i) & "DGain=" & CStr(goLoops(UnitNumber, i).DGain) & vbCrLf
                If goLoops(UnitNumber, i).EnableCalibration = True Then
                    sPump(i) = sPump(i) & "EnableCalibration=" & "1" & vbCrLf
                Else
                    sPump(i) = sPump(i) & "EnableCalibration=" & "0" & vbCrLf
                End If
                sPump(i) = sPump(i) & "IGain=" & CStr(goLoops(UnitNumber, i).IGain) & vbCrLf
                sPump(i) = sPump(i) & "InputDevice=" & CStr(goLoops(UnitNumber, i).InputDevice) & vbCrLf
                sPump(i) = sPump(i) & "InputModule=" & CStr(goLoops(UnitNumber, i).InputModule) & vbCrLf
                sPump(i) = sPump(i) & "InputOffset=" & CStr(goLoops(UnitNumber, i).InputOffset) & vbCrLf
                sPump(i) = sPump(i) & "InputType=" & CStr(goLoops(UnitNumber, i).InputType) & vbCrLf
                sPump(i) = sPump(i) & "LoopType=" & CStr(goLoops(UnitNumber, i).LoopType) & vbCrLf
                If goLoops(UnitNumber, i).mAmp0To20 = True Then
                    sPump(i) = sPump(i) & "mAmp0To20=" & "1" & vbCrLf
                Else
                    sPump(i) = sPump(i) & "mAmp0To20=" & "0" & vbCrLf
                End If
                sPump(i) = sPump(i) & "NormConst=" & CStr(goLoops(UnitNumber, i).NormConst) & vbCrLf
                sPump(i) = sPump(i) & "OutputAction=" & CStr(goLoops(UnitNumber, i).OutputAction) & vbCrLf
                sPump(i) = sPump(i) & "OutputADevice=" & CStr(goLoops(UnitNumber, i).OutputADevice) & vbCrLf
                sPump(i) = sPump(i) & "OutputBDevice=" & CStr(goLoops(UnitNumber, i).OutputBDevice) & vbCrLf
                sPump(i) = sPump(i) & "OutputModuleA=" & CStr(goLoops(UnitNumber, i).OutputModuleA) & vbCrLf
                sPump(i) = sPump(i) & "OutputModuleB=" & CStr(goLoops(UnitNumber, i).OutputModuleB) & vbCrLf
                sPump(i) = sPump(i) & "OutputMult=" & CStr(goLoops(UnitNumber, i).OutputMult) & vbCrLf
                sPump(i) = sPump(i) & "OutputTypeA=" & CStr(goLoops(UnitNumber, i).OutputTypeA) & vbCrLf
                sPump(i) = sPump(i) & "OutputTypeB=" & CStr(goLoops(UnitNumber, i).OutputTypeB) & vbCrLf
                ' OutputPercent, and RawInput further down, are always written as 0 whatever the
                ' loop's current state.
                sPump(i) = sPump(i) & "OutputPercent=" & CStr(0) & vbCrLf
                sPump(i) = sPump(i) & "PGain=" & CStr(goLoops(UnitNumber, i).PGain) & vbCrLf
                If goLoops(UnitNumber, i).Primary = True Then
                    ' This flag is stored under the label Primary1, not Primary, so a lookup must
                    ' use that exact label.
                    sPump(i) = sPump(i) & "Primary1=" & "1" & vbCrLf
                Else
                    sPump(i) = sPump(i) & "Primary1=" & "0" & vbCrLf
                End If
                ' Stored under PumpAsgn, the same field name that ChangePumpAsgn passes to
                ' SaveDBValue.
                sPump(i) = sPump(i) & "PumpAsgn=" & CStr(goLoops(UnitNumber, i).PumpAssign) & vbCrLf
                sPump(i) = sPump(i) & "PWMPeriod=" & CStr(goLoops(UnitNumber, i).PWMPeriod) & vbCrLf
                sPump(i) = sPump(i) & "RawInput=" & CStr(0) & vbCrLf
                sPump(i) = sPump(i) & "Sensitivity=" & CStr(goLoops(UnitNumber, i).Sensitivity) & vbCrLf
                sPump(i) = sPump(i) & "SetptHighLimit=" & CStr(goLoops(UnitNumber, i).SPHighLimit) & vbCrLf
                sPump(i) = sPump(i) & "SetptLowLimit=" & CStr(goLoops(UnitNumber, i).SPLowLimit) & vbCrLf
                sPump(i) = sPump(i) & "TotalFlowRate=" & CStr(goLoops(UnitNumber, i).PumpTotalFlowRate) & vbCrLf
                sPump(i) = sPump(i) & "ZeroStandard=" & CStr(goLoops(UnitNumber, i).ZeroStandard) & vbCrLf
                sPump(i) = sPump(i) & "ABSLow=" & CStr(goLoops(UnitNumber, i).ABSLowLimit) & vbCrLf
                sPump(i) = sPump(i) & "ABSHigh=" & CStr(goLoops(UnitNumber, i).ABSHighLimit) & vbCrLf
                If goLoops(UnitNumber, i).ABSEnable = True Then
                    sPump(i) = sPump(i) & "ABSEnable=" & "1" & vbCrLf
                Else
                    sPump(i) = sPump(i) & "ABSEnable=" & "0" & vbCrLf
                End If
                If goLoops(UnitNumber, i).ABSAudible = True Then
                    sPump(i) = sPump(i) & "ABSAudible=" & "1" & vbCrLf
                Else
                    sPump(i) = sPump(i) & "ABSAudible=" & "0" & vbCrLf
                End If

                sPump(i) = sPump(i) & "DEVLow=" & CStr(goLoops(UnitNumber, i).DEVLowLimit) & vbCrLf
                sPump(i) = sPump(i) & "DEVHigh=" & CStr(goLoops(UnitNumber, i).DEVHighLimit) & vbCrLf
                If goLoops(UnitNumber, i).DEVEnable = True Then
                    sPump(i) = sPump(i) & "DEVEnable=" & "1" & vbCrLf
                Else
                    sPump(i) = sPump(i) & "DEVEnable=" & "0" & vbCrLf
                End If
                If goLoops(UnitNumber, i).DEVAudible = True Then
                    sPump(i) = sPump(i) & "DEVAudible=" & "1" & vbCrLf
                Else
                    sPump(i) = sPump(i) & "DEVAudible=" & "0" & vbCrLf
                End If

                ' Taken from gAlmShut, indexed by unit and loop like goLoops, rather than from the
                ' loop object.
                sPump(i) = sPump(i) & "ShutDown=" & gAlmShut(UnitNumber, i) & vbCrLf

                Dim sTrendLabels(5) As String
                Dim sTrendValues(5) As String
                Dim j As Int32

                sTrendLabels(0) = "TrendPosition="
                sTrendLabels(1) = "TrendColor="
                sTrendLabels(2) = "TrendHigh="
                sTrendLabels(3) = "TrendLow="
                sTrendLabels(4) = "TrendSampleRate="
                ' These defaults are written when no trend slot selects this loop.
                sTrendValues(0) = "255"
                sTrendValues(1) = "255"
                sTrendValues(2) = "100"
                sTrendValues(3) = "0"
                sTrendValues(4) = "30"

                ' Scans all eight trend slots, and a slot whose selected loop equals i supplies
                ' the values. If several slots select the same loop, the last one (highest j)
                ' wins, and TrendPosition records that slot's index.
                For j = 0 To 7

                    If gobjLogger.TrendSettings.SelectedLoopNumber(UnitNumber, j) = i Then
                        sTrendValues(0) = CStr(j)
                        ' The display color is stored through ToKnownColor, so a color that is not
                        ' a named known color comes out as 0.
                        sTrendValues(1) = CStr(gobjLogger.TrendSettings.DisplayColor(UnitNumber, j).ToKnownColor)
                        sTrendValues(2) = CStr(gobjLogger.TrendSettings.DisplayHigh(UnitNumber, j))
                        sTrendValues(3) = CStr(gobjLogger.TrendSettings.DisplayLow(UnitNumber, j))
                        sTrendValues(4) = CStr(gobjLogger.TrendSettings.SampleRate(UnitNumber, j))
                    End If

                Next j 'Each Trend per Loop

                ' All five trend lines appear in every loop section, whether or not the loop is
                ' trended.
                sPump(i) = sPump(i) & sTrendLabels(0) & sTrendValues(0) & vbCrLf
                sPump(i) = sPump(i) & sTrendLabels(1) & sTrendValues(1) & vbCrLf
                sPump(i) = sPump(i) & sTrendLabels(2) & sTrendValues(2) & vbCrLf
                sPump(i) = sPump(i) & sTrendLabels(3) & sTrendValues(3) & vbCrLf
                sPump(i) = sPump(i) & sTrendLabels(4) & sTrendValues(4) & vbCrLf

                i = i + 1 'Next Loop
            Loop Until i > 31 'MAX_PUMPS

            'Construct file
            For i = 0 To 31 'MAX_PUMPS - 1
                ' Sections are appended in loop order, so [Loop01] through [Loop32] follow the
                ' unit section.
                sCurr = sCurr & sPump(i)
            Next i
            ' [END] closes the file after the last loop section.
            sCurr = sCurr & "[END]" & vbCrLf

            PrgBar.Value = 100
            ' The text is written in one call with the flush flag set. The bar shows full just
            ' before the write and is reset to 0 afterwards, even if the write fails, because
            ' WriteTextFile catches its own exceptions.
            WriteTextFile(sFile, sCurr, True)
            PrgBar.Value = 0

        Catch ex As Exception
            ' A failure while building the text skips WriteTextFile entirely, so no partial file
            ' is written from here.
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, KEY_NOTIFY, "ERROR:Module1-SaveConfigFile")
            If Not EvLogger Is Nothing Then _
                    EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                    clsQUAVOVEXEventLogger.LogTargets.File, (ex.Message & ex.StackTrace))
        Finally
        End Try
    End Sub

#End Region

#Region "String Function"

    ''' <summary>
    ''' Returns the value written after sLabel= in a block of CR/LF-separated label=value lines,
    ''' such as the text that SaveConfigFile produces and ReadTextFile loads. The first matching
    ''' line wins, so for labels repeated in every loop section the caller gets the occurrence
    ''' nearest the start of sStream. When no label matches and no further = exists, the result is
    ''' "No match", or an empty string if no candidate was examined.
    ''' </summary>
    Public Function GetString(ByVal sStream As String, ByVal sLabel As String) As String

        Dim sRet As String = ("")
        Dim sStop As String = ("")
        Dim sVal As String = ("")

        Dim sDelim As String = ("=")

        ' Positions are 1-based, as Mid and InStr expect.
        Dim iParse As Int32 = 1
        Dim iPos1 As Int32 = 0
        Dim iPos2 As Int32 = 0

        Try
            sVal = sStream

            Do
                If iParse >= Len(sVal) Then Exit Do
                ' Skips carriage returns, line feeds, tabs and Chr(20) at the start of a candidate
                ' label. Other characters, spaces included, stay part of the label.
                Do While iParse < Len(sVal)
                    If Mid(sVal, iParse, 1) = Chr(13) Or Mid(sVal, iParse, 1) = Chr(10) Or Mid(sVal, iParse, 1) = Chr(9) Or Mid(sVal, iParse, 1) = Chr(20) Then
                        iParse = iParse + 1
                    Else
                        Exit Do
                    End If
                Loop
                If iParse >= Len(sVal) Then Exit Do
                ' The candidate label is everything from the current position up to the next =, so
                ' it must equal sLabel exactly, with no surrounding spaces.
                iPos1 = InStr(iParse, sVal, sDelim)
                If iPos1 = 0 Then Exit Do
                sRet = Mid$(sVal, iParse, iPos1 - iParse)
                If sRet = sLabel Then
                    ' On a match, the value runs from just after = to the next carriage return,
                    ' excluding the CR/LF pair. For example, "LoopName=Tank" & vbCrLf &
                    ' "Setpoint=7.5" & vbCrLf with the label Setpoint gives "7.5".
                    iParse = iPos1 + 1 'Get value here
                    iPos1 = InStr(iParse, sVal, Chr(13))
                    sRet = Mid$(sVal, iParse, iPos1 - iParse)
                    Exit Do
                Else
                    ' On a miss, parsing jumps to the next carriage return and resumes two
                    ' characters past it, skipping the CR/LF pair. In the example above, the first
                    ' candidate LoopName fails, = is at 9 and the CR at 14, so parsing resumes at
                    ' 16, where Setpoint starts.
                    sRet = "No match"
                    iParse = iPos1
                    iPos1 = InStr(iParse + 1, sVal, Chr(13))
                    If iPos1 = 0 Then Exit Do Else iParse = iPos1 + 2
                End If
            Loop Until sRet = ""

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, KEY_NOTIFY, "ERROR:Module1-GetString")
            If Not EvLogger Is Nothing Then _
                    EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                    clsQUAVOVEXEventLogger.LogTargets.File, (ex.Message & ex.StackTrace))
        Finally
        End Try

        ' Returns whatever sRet last held, so after a caught error the caller gets the result of
        ' the last completed step rather than an error marker.
        Return sRet

    End Function

#End Region

#Region "Read/Write Text Files"

    'Read Text File
    Public Function ReadTextFile(ByVal sPath As String) As String
        ' Returns the whole file as one string. If opening or reading fails, the error is shown
        ' and logged and the function returns Nothing; GetString then yields an empty string,
        ' because Len of Nothing is 0.
        Try
            Dim srReader As New System.IO.StreamReader(sPath)
            ReadTextFile = srReader.ReadToEnd()
            srReader.Close()
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, KEY_NOTIFY, "ERROR:Module1-ReadTextFile")
            If Not EvLogger Is Nothing Then _
                    EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                    clsQUAVOVEXEventLogger.LogTargets.File, (ex.Message & ex.StackTrace))
        Finally
        End Try
    End Function

    'Writes Text File
    Public Sub WriteTextFile(ByVal sPath As String, ByVal sValue As String, ByVal Flush As Boolean)

        Try
            ' A StreamWriter opened on a path creates the file, or replaces the contents of an
            ' existing one, and writes UTF-8 text.
            Dim swWriter As New System.IO.StreamWriter(sPath)
            swWriter.Write(sValue)
            swWriter.Close()
            ' FlushFileToDisk is called only after Close, once the writer has released the file.
            If Flush Then
                FlushFileToDisk(sPath)
            End If

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, KEY_NOTIFY, "ERROR:Module1-WriteTextFile")
            If Not EvLogger Is Nothing Then _
                    EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                    clsQUAVOVEXEventLogger.LogTargets.File, (ex.Message & ex.StackTrace))
        Finally
        End Try

    End Sub

#End Region

#Region "Change Pump Values"

    ''' <summary>
    ''' Forwards to ChangeSetPoint, which already catches and reports its own errors.
    ''' </summary>
    Public Sub ChangePumpSetPoint(ByVal iUnit As Int32, _
                                   ByVal iLoop As Int32, _
                                   ByVal fValue As Double)
        Try
            ChangeSetPoint(iUnit, iLoop, fValue)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, KEY_NOTIFY, "ERROR:Module1-ChgPumpSetPoint")
            If Not EvLogger Is Nothing Then _
                    EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                    clsQUAVOVEXEventLogger.LogTargets.File, (ex.Message & ex.StackTrace))
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Passes True as the fourth argument to ChangeLoopName; any error it raises is shown and
    ''' logged here.
    ''' </summary>
    Public Sub ChangePumpLoopName(ByVal iUnit As Int32, _
                                   ByVal iLoop As Int32, _
                                   ByVal sValue As String)

        Try
            ChangeLoopName(iUnit, iLoop, sValue, True)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, KEY_NOTIFY, "ERROR:Module1-ChgPumpSetPoint")
            If Not EvLogger Is Nothing Then _
                    EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                    clsQUAVOVEXEventLogger.LogTargets.File, (ex.Message & ex.StackTrace))
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Updates the live loop only when hardware is present, but stores the value through
    ''' SaveDBValue under PumpAsgn in either case, so the stored setting changes even without
    ''' hardware.
    ''' </summary>
    Public Sub ChangePumpAsgn(ByVal iUnit As Int32, _
                               ByVal iLoop As Int32, _
                               ByVal iValue As Int32)
        Dim sBaseField As String = "PumpAsgn"
        Try
            'check for hardware first
            If bHasHdw Then
                goLoops(iUnit, iLoop).PumpAssign = CInt(iValue)
            End If

            SaveDBValue(iUnit, iLoop, sBaseField, CStr(iValue), True)

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, KEY_NOTIFY, "ERROR:Module1-ChgPumpAsgn")
            If Not EvLogger Is Nothing Then _
                    EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                    clsQUAVOVEXEventLogger.LogTargets.File, (ex.Message & ex.StackTrace))
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' The stored text is the value after the CSng conversion, read back from the loop when
    ''' hardware is present, so it reflects the Single-rounded value rather than the Double passed
    ''' in. A value such as 7.5 is stored as 7.5, while values with no exact Single form gain extra
    ''' digits.
    ''' </summary>
    Public Sub ChangeSetPoint(ByVal iUnit As Int32, _
                               ByVal iLoop As Int32, _
                               ByVal fValue As Double)
        Dim fSP As Double = CSng(fValue)
        Dim sBaseField As String = "Setpoint"

        Try
            'check for hardware first

            If bHasHdw Then
                goLoops(iUnit, iLoop).SetPoint = CSng(fValue)
                fSP = goLoops(iUnit, iLoop).SetPoint
            End If
            SaveDBValue(iUnit, iLoop, sBaseField, CStr(fSP), True)

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, KEY_NOTIFY, "ERROR:Module1-ChgSetPoint")
            If Not EvLogger Is Nothing Then _
                    EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                    clsQUAVOVEXEventLogger.LogTargets.File, (ex.Message & ex.StackTrace))
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Forwards to ChangeControlMode, which handles its own errors.
    ''' </summary>
    Public Sub ChangePumpControlMode(ByVal iUnit As Int32, _
                               ByVal iLoop As Int32, _
                               ByVal iValue As Int32)
        Try
            ChangeControlMode(iUnit, iLoop, iValue)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, KEY_NOTIFY, "ERROR:Module1-ChgPumpControlMode")
            If Not EvLogger Is Nothing Then _
                    EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                    clsQUAVOVEXEventLogger.LogTargets.File, (ex.Message & ex.StackTrace))
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' CType converts any integer to clsB310Loop.ContMode without range checking. The same integer
    ''' is stored as text under ControlMode, the label SaveConfigFile writes for each loop.
    ''' </summary>
    Public Sub ChangeControlMode(ByVal iUnit As Int32, _
                               ByVal iLoop As Int32, _
                               ByVal iValue As Int32)

        Try
            Dim sBaseField As String = "ControlMode"

            'check for hardware first

            If bHasHdw Then
                goLoops(iUnit, iLoop).ControlMode = CType(iValue, clsB310Loop.ContMode)
            End If

            SaveDBValue(iUnit, iLoop, sBaseField, CStr(iValue), True)

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, KEY_NOTIFY, "ERROR:Module1-ChgControlMode")
            If Not EvLogger Is Nothing Then _
                    EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, _
                    clsQUAVOVEXEventLogger.LogTargets.File, (ex.Message & ex.StackTrace))
        Finally
        End Try

    End Sub

#End Region

End Module
