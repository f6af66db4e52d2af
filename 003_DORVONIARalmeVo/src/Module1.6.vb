Option Strict Off
Option Explicit On
Imports DordaFen
Imports System.management
Imports System.IO
Imports System.IO.Ports
Imports B310CTRL
Imports SequenceController



Partial Module Module1

    ''' <summary>
    ''' Reads the main configuration file, first copying the locked default into place when the file
    ''' is absent, then fills MainIni from the [NBSMAIN] section. Any exception is shown in a
    ''' message box and also logged when EvLogger exists, so callers never receive it.
    ''' </summary>
    Public Sub FillMainIni()
        Try
            Dim ChkPos, Count, strLen As Integer
            Dim tStr, tStr2, strObj As String
            Dim oVal As Object
            Dim tmpStr As String = ""
            ChkPos = 0
            tStr = ""
            Count = 0
            oVal = ""
            Dim tStr3 As String = ""
            strObj = ""
            tStr2 = ""

            tStr = "D:\Active\DORVONIA.CFG"

            ' Dir returns the file name when the file exists and an empty string otherwise;
            ' comparing upper-cased names makes the check case-insensitive.
            If UCase(Dir(tStr)) <> "DORVONIA.CFG" Then
                MsgBox("Main INI file Not Found. Defaulting to Original Settings...", _
                KEY_NOTIFY, "ERROR-Loading INI File")
                ' The default takes the missing file's place, and FlushFileToDisk runs on the new
                ' copy before LoadIniFile reads it below.
                FileCopy("C:\DORVONIA\Locked\DORVONIA.DEF", tStr)
                FlushFileToDisk(tStr)
            End If
            tmpStr = LoadIniFile(tStr)

            oVal = "[NBSMAIN]"
            ' InStr is 1-based and returns 0 when the header is absent, in which case the method
            ' returns and nothing in MainIni changes.
            ChkPos = InStr(tmpStr, oVal)
            If ChkPos = 0 Then
                MsgBox("Invalid Filename!", KEY_NOTIFY, "ERROR - Main Section Not Found")
                Exit Sub
            End If

            ' The section text starts two characters past the header, skipping the line break
            ' after it. Example: a header at position 1 with length 9 gives a start of 12, and a
            ' 40-character file gives strLen 29. A header at the very end gives strLen of zero or
            ' less, so the section is taken as empty.
            strLen = Len(tmpStr) - (ChkPos + Len(oVal) + 2) + 1
            If strLen > 0 Then
                strObj = Mid(tmpStr, ChkPos + Len(oVal) + 2, strLen)
            Else
                strObj = ""
            End If

            MainIni.Language = GetString(strObj, "Language")
            ' CInt on a non-numeric value throws, which jumps to the Catch and skips every
            ' assignment after it, including the Language fallback below.
            MainIni.SCADAMode = CInt(GetString(strObj, "SCADAMode"))
            ' On this board type the SCADA serial port is fixed at 4 and the file's SCADACommPort
            ' value is never read.
            If gSBCType = "PCM-9562" Then
                MainIni.SCADACommPort = 4
            Else
                MainIni.SCADACommPort = CInt(GetString(strObj, "SCADACommPort"))
            End If
            MainIni.SCADATCPPort = CInt(GetString(strObj, "SCADATCPPort"))
            ' The text "No match" is treated as an absent Language key and replaced with English.
            If MainIni.Language = "No match" Then
                MainIni.Language = "English"
            End If

        Catch ex As Exception
            MsgBox(ex.Message & vbNewLine & vbNewLine & ex.StackTrace, KEY_NOTIFY, "ERROR:Module1-FillMainIni")
            If EvLogger IsNot Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
            End If
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Names the model of the unit that answered on the bus as Unit: "BF310", "BF415" or "BF510",
    ''' or "" while the unit has not answered (or reports another type).
    ''' </summary>
    Public Sub DetermineUnitType(ByVal Bus As clsB310ControlBus, ByVal Unit As Integer, ByRef TypeName As String)
        TypeName = ""
        If Bus Is Nothing OrElse Bus.Controllers(Unit) Is Nothing Then Exit Sub
        Select Case Bus.Controllers(Unit).UnitType
            Case CUnitTypes.UTYBF310
                TypeName = "BF310"
            Case CUnitTypes.UTYBF415
                TypeName = "BF415"
            Case CUnitTypes.UTY51A
                TypeName = "BF510"
        End Select
    End Sub

    ''' <summary>
    ''' Each unit's default control file, as FillUnitIni picks it for the type the unit reports.
    ''' </summary>
    Public gsUnitDefFile(3) As String

    ''' <summary>
    ''' Loads the settings of unit i into UnitIni(i): picks the default control file for the
    ''' detected unit type, creates CONTROLi.CFG from it or validates the existing one, brings the
    ''' calibration backups in step, then parses the [CONTROLLER] section. Non-numeric values fall
    ''' back to defaults, so a partial file still loads, and exceptions are only logged.
    ''' </summary>
    Public Sub FillUnitIni(i As Integer)
        Dim ChkPos, Count, strLen As Integer
        Dim tStr, tStr2, tStr3, strObj, strTmp As String
        Dim oVal As Object
        Dim tmpStr As String = ""
        ChkPos = 0
        tStr3 = ""
        Count = 0
        oVal = ""
        Dim tmpKey As String = ""
        strObj = ""
        tStr2 = ""
        strTmp = ""

        ' A call with i = 0 starts a new pass, re-arming the one-time restore notice for this unit
        ' and the ones that follow.
        If i = 0 Then
            MsgFlag = False
        End If
        Try
            If objControlBus IsNot Nothing Then
                ' After this call tStr holds the type string compared below; unknown types and a
                ' missing control bus both fall back to the BF310 default.
                DetermineUnitType(objControlBus, i, tStr)
                If tStr = "BF415" Then
                    gsDefFile = "C:\DORVONIA\Locked\BF415CONTROL.DEF"
                ElseIf tStr = "BF310" Then
                    gsDefFile = "C:\DORVONIA\Locked\BF310CONTROL.DEF"
                ElseIf tStr = "BF510" Then
                    ' BF510 has two default files, chosen by the New510 flag of the first
                    ' controller on the bus.
                    If objControlBus.Controllers(0).New510 Then
                        gsDefFile = "C:\DORVONIA\Locked\BF51ACONTROL.DEF"
                    Else
                        gsDefFile = "C:\DORVONIA\Locked\BF510CONTROL.DEF"
                    End If
                Else
                    gsDefFile = "C:\DORVONIA\Locked\BF310CONTROL.DEF"
                End If
            Else
                MsgBox("Controller Object Not Found", vbExclamation)
                gsDefFile = "C:\DORVONIA\Locked\BF310CONTROL.DEF"
            End If
            gsUnitDefFile(i) = gsDefFile


            ' Example: unit 2 uses CONTROL2.CFG and CalibrationBackup2.dat, both in D:\Active\.
            tStr2 = "CONTROL" & CStr(i) & ".CFG"
            tStr = "CalibrationBackup" & CStr(i) & ".dat"

            ' A missing file is replaced by the default, and ValidateConfigFile runs only on a
            ' file that already existed, never on a fresh copy.
            If UCase(Dir("D:\Active\" & tStr2)) <> UCase(tStr2) Then
                If Not MsgFlag Then
                    MsgBox("Starting up without previous configuration file. Defaulting to Original Settings...", vbOKOnly, "Restoring Default Configuration")
                    MsgFlag = True
                End If
                FileCopy(gsDefFile, "D:\Active\" & tStr2)
                FlushFileToDisk("D:\Active\" & tStr2)
            Else
                ValidateConfigFile(i)
            End If

            'make sure that the device calibration backups are updated when called to do so
            If File.Exists("D:\Active\" & tStr) Then
                RetrieveTMFCCalBackup(i)
                RetrieveBF510Backup(i)
                RetrieveLoopCalBackup(i)
            Else
                ' With no backup file for this unit the copy routines run instead of the retrieve
                ' ones; either way this finishes before the CFG file is parsed below.
                CopyTMFCCalToBackup(i)
                CopyBF510ToBackup(i)
                CopyLoopCalToBackup(i)
            End If

            ' The file is read only now, so the text reflects any default copy or validation done
            ' above.
            tmpStr = LoadIniFile("D:\Active\" & tStr2)

            oVal = "[CONTROLLER]"
            ChkPos = InStr(tmpStr, oVal)
            ' A missing section returns before any UnitIni(i) field is assigned, so values from an
            ' earlier load remain.
            If ChkPos = 0 Then
                MsgBox("Config File Error", KEY_NOTIFY, "ERROR - CONTROLLER Section Not Found")
                Exit Sub
            End If

            strLen = Len(tmpStr) - (ChkPos + Len(oVal) + 2) + 1
            If strLen > 0 Then
                strObj = Mid(tmpStr, ChkPos + Len(oVal) + 2, strLen)
            Else
                strObj = ""
            End If

            ' String keys are stored exactly as GetString returns them; only the numeric keys
            ' below are guarded.
            UnitIni(i).UnitName = GetString(strObj, "UnitName")
            UnitIni(i).ControlMode = GetString(strObj, "ControlMode")
            UnitIni(i).CfgFileRev = GetString(strObj, "Revision")
            UnitIni(i).RecipeFile = GetString(strObj, "RecipeFile")

            ' Each numeric key follows the same pattern: an IsNumeric guard, then CInt or CSng,
            ' otherwise 0. CInt rounds fractions, so "2.6" becomes 3.
            tStr3 = GetString(strObj, "AuxpHMode")
            If IsNumeric(tStr3) Then
                UnitIni(i).AuxpHMode = CInt(tStr3)
            Else
                UnitIni(i).AuxpHMode = 0
            End If

            tStr3 = GetString(strObj, "VesselSize")
            If IsNumeric(tStr3) Then
                UnitIni(i).VesselSize = CInt(tStr3)
            Else
                UnitIni(i).VesselSize = 0
            End If

            tStr3 = GetString(strObj, "GasMixMode")
            If IsNumeric(tStr3) Then
                UnitIni(i).GasMixMode = CInt(tStr3)
            Else
                UnitIni(i).GasMixMode = 0
            End If

            tStr3 = GetString(strObj, "AFSAddress")
            If IsNumeric(tStr3) Then
                UnitIni(i).AFSAddress = CInt(tStr3)
            Else
                UnitIni(i).AFSAddress = 0
            End If

            tStr3 = GetString(strObj, "ModbusAddress")
            If IsNumeric(tStr3) Then
                UnitIni(i).ModbusAddress = CInt(tStr3)
            Else
                UnitIni(i).ModbusAddress = 0
            End If

            tStr3 = GetString(strObj, "LastLoopNumber")
            If IsNumeric(tStr3) Then
                UnitIni(i).LastLoopNumber = CInt(tStr3)
            Else
                UnitIni(i).LastLoopNumber = 0
            End If

            ' MixFlow, like the TMFC zero and gain values, goes through CSng so fractions are
            ' kept.
            tStr3 = GetString(strObj, "MixFlow")
            If IsNumeric(tStr3) Then
                UnitIni(i).MixFlow = CSng(tStr3)
            Else
                UnitIni(i).MixFlow = 0
            End If

            tStr3 = GetString(strObj, "OverlayMix")
            If IsNumeric(tStr3) Then
                UnitIni(i).OvlyMix = CInt(tStr3)
            Else
                UnitIni(i).OvlyMix = 0
            End If

            tStr3 = GetString(strObj, "OverlayTMFC")
            If IsNumeric(tStr3) Then
                UnitIni(i).OvlyTMFC = CInt(tStr3)
            Else
                UnitIni(i).OvlyTMFC = 0
            End If

            tStr3 = GetString(strObj, "GasMixCycleTime")
            If IsNumeric(tStr3) Then
                UnitIni(i).GasMixCycleTime = CInt(tStr3)
            Else
                UnitIni(i).GasMixCycleTime = 0
            End If

            tStr3 = GetString(strObj, "GasMixOffTime")
            If IsNumeric(tStr3) Then
                UnitIni(i).GasMixOffTime = CInt(tStr3)
            Else
                UnitIni(i).GasMixOffTime = 0
            End If

            tStr3 = GetString(strObj, "CoolingMode")
            If IsNumeric(tStr3) Then
                UnitIni(i).CoolingMode = CInt(tStr3)
            Else
                UnitIni(i).CoolingMode = 0
            End If

            tStr3 = GetString(strObj, "FermOverlay")
            If IsNumeric(tStr3) Then
                UnitIni(i).FermOverlay = CInt(tStr3)
            Else
                UnitIni(i).FermOverlay = 0
            End If

            tStr3 = GetString(strObj, "MagneticDrive")
            If IsNumeric(tStr3) Then
                UnitIni(i).MagneticDrive = CInt(tStr3)
            Else
                UnitIni(i).MagneticDrive = 0
            End If

            tStr3 = GetString(strObj, "ExhaustCondenser")
            If IsNumeric(tStr3) Then
                UnitIni(i).ExhaustCondenser = CInt(tStr3)
            Else
                UnitIni(i).ExhaustCondenser = 0
            End If


            tStr3 = GetString(strObj, "PressureControl")
            If IsNumeric(tStr3) Then
                UnitIni(i).PressureCtrl = CInt(tStr3)
            Else
                UnitIni(i).PressureCtrl = 0
            End If

            ' This is the only key whose fallback is not 0: a missing or non-numeric linearity
            ' becomes 0.5.
            tStr3 = GetString(strObj, "DOAgitCascLinearity")
            If IsNumeric(tStr3) Then
                UnitIni(i).DOAgitCascLin = CSng(tStr3)
            Else
                UnitIni(i).DOAgitCascLin = 0.5
            End If

            tStr3 = GetString(strObj, "OITLocked")
            If IsNumeric(tStr3) Then
                UnitIni(i).OITLocked = CInt(tStr3)
            Else
                UnitIni(i).OITLocked = 0
            End If

            ' ReDim without Preserve allocates five fresh elements, indices 0 to 4, and discards
            ' the values from any earlier load of this unit.
            ReDim UnitIni(i).TMFCOffset(4)
            ReDim UnitIni(i).TMFCCalGain(4)
            ReDim UnitIni(i).TMFCZeroStd(4)
            For Count = 0 To 4
                ' Index 0 reads the overlay keys such as TMFCOvlOffset, while indices 1 to 4 read
                ' TMFC1Offset through TMFC4Offset.
                If Count = 0 Then
                    tmpKey = "Ovl"
                Else
                    tmpKey = CStr(Count)
                End If

                tStr3 = GetString(strObj, "TMFC" & tmpKey & "Offset")
                If IsNumeric(tStr3) Then
                    ' Offsets are whole numbers through CInt, while zero standard and gain keep
                    ' fractions through CSng.
                    UnitIni(i).TMFCOffset(Count) = CInt(tStr3)
                Else
                    UnitIni(i).TMFCOffset(Count) = 0
                End If

                tStr3 = GetString(strObj, "TMFC" & tmpKey & "ZeroStd")
                If IsNumeric(tStr3) Then
                    UnitIni(i).TMFCZeroStd(Count) = CSng(tStr3)
                Else
                    UnitIni(i).TMFCZeroStd(Count) = 0
                End If

                tStr3 = GetString(strObj, "TMFC" & tmpKey & "CalGain")
                If IsNumeric(tStr3) Then
                    UnitIni(i).TMFCCalGain(Count) = CSng(tStr3)
                Else
                    UnitIni(i).TMFCCalGain(Count) = 0
                End If
            Next
            ' tmpKey is reused here to hold the port values.
            tmpKey = GetString(strObj, "SSpHPort")
            If IsNumeric(tmpKey) Then
                UnitIni(i).SSpHPort = CInt(tmpKey)
            Else
                UnitIni(i).SSpHPort = 0
            End If

            tmpKey = GetString(strObj, "SSDOPort")
            If IsNumeric(tmpKey) Then
                UnitIni(i).SSDOPort = CInt(tmpKey)
            Else
                UnitIni(i).SSDOPort = 0
            End If

        Catch ex As Exception
            ' Errors here are logged but not shown, unlike in FillMainIni; fields assigned before
            ' the failure keep their new values.
            If EvLogger IsNot Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
            End If
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Makes sure a unit's sterilization sequence file exists, or rebuilds it when ForceCopy is
    ''' set. UnitType 1 gets a verbatim copy of the locked BF415 default, and UnitType 2 gets a
    ''' sequence built from the BF510 default plus the installed options. Exceptions are ignored.
    ''' </summary>
    Public Sub CheckSterSeqFile(ByVal Unit As Integer, Optional ByVal ForceCopy As Boolean = False)
        Dim sF As String
        Try
            ' Only unit types 1 and 2 give sF a file name.
            If UnitIni(Unit).UnitType = 1 Then
                sF = "415STERCFG" & CStr(Unit) & ".XML"
            ElseIf UnitIni(Unit).UnitType = 2 Then
                sF = "510STERCFG" & CStr(Unit) & ".XML"
            End If

            ' ForceCopy skips the existence check and also suppresses the notice; a MsgFlag
            ' already set by FillUnitIni suppresses it as well.
            If ForceCopy Or UCase(Dir("D:\Active\" & sF)) <> UCase(sF) Then
                If Not ForceCopy And Not MsgFlag Then
                    MsgBox("Starting without previous sterilize configuration file. Defaulting to Original Settings...", vbInformation, "Restoring Default Configuration")
                End If
                If UnitIni(Unit).UnitType = 1 Then
                    FileCopy("C:\DORVONIA\Locked\BF415SterSeq.DEF", "D:\Active\" & sF)
                    FlushFileToDisk("D:\Active\" & sF)
                ElseIf UnitIni(Unit).UnitType = 2 Then
                    ' The type-2 path builds and writes the sequence file itself rather than
                    ' copying the default.
                    ConfigureBF510SterSeq("C:\DORVONIA\Locked\BF510SterSeq.DEF", Unit)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Loads the default sequence into clsSequencer and appends one output per installed option at
    ''' the next free 1-based index, setting that output's mode in each of the seven phases, then
    ''' writes the result. Cnt always holds the index of the last output, so the order of the blocks
    ''' decides the numbering. Options come from UnitIni(Unit) and the controller from
    ''' objController(Unit), so FillUnitIni(Unit) must run first.
    ''' </summary>
    Private Sub ConfigureBF510SterSeq(ByVal sFile As String, ByVal Unit As Integer)
        Dim Cnt, i, tmp As Integer
        Dim tmpout As clsOutputCtrl
        Dim tmpPh As clsPhase

        Dim Seq As New clsSequencer(objController(Unit), sFile)

        ' Example: a default with 12 outputs and FermOverlay 1, MagneticDrive 0 and
        ' ExhaustCondenser 1 places FY-23B at 13, TY-24A at 14 and TY-4A at 15, with gas mixes
        ' starting at 16.
        Cnt = Seq.GetNumOutputs

        If UnitIni(Unit).FermOverlay = 1 Then
            ' Every phase gets an OutMode for the new index; OutPct is set only where the mode is
            ' ON or CTRL.
            Seq.AddOutputs(Cnt + 1)
            tmpout = Seq.Output(Cnt + 1)
            tmpout.Name = "FY-23B"
            tmpout.OutMod = 4
            tmpout.OutDev = 9
            tmpout.CtrlLoop = 1
            tmpout.CtrlSP = 0
            tmpout.Period = 10000
            tmpPh = Seq.GetPhaseByName("Growth")
            tmpPh.OutMode(Cnt + 1) = "OFF"
            tmpPh = Seq.GetPhaseByName("Drain")
            tmpPh.OutMode(Cnt + 1) = "OFF"
            tmpPh = Seq.GetPhaseByName("Heat A")
            tmpPh.OutMode(Cnt + 1) = "OFF"
            tmpPh = Seq.GetPhaseByName("Heat B")
            tmpPh.OutMode(Cnt + 1) = "ON"
            tmpPh.OutPct(Cnt + 1) = 20
            tmpPh = Seq.GetPhaseByName("Steril")
            tmpPh.OutMode(Cnt + 1) = "ON"
            tmpPh.OutPct(Cnt + 1) = 20
            tmpPh = Seq.GetPhaseByName("Cool A")
            tmpPh.OutMode(Cnt + 1) = "ON"
            tmpPh.OutPct(Cnt + 1) = 100
            tmpPh = Seq.GetPhaseByName("Cool B")
            tmpPh.OutMode(Cnt + 1) = "ON"
            tmpPh.OutPct(Cnt + 1) = 100
            ' FY-23A is switched off in both cooling phases while FY-23B runs there at 100
            ' percent. The loop covers the new output too, and Exit For stops at the first FY-23A.
            For tmp = 1 To Seq.GetNumOutputs
                tmpout = Seq.Output(tmp)
                If tmpout IsNot Nothing Then
                    If tmpout.Name = "FY-23A" Then
                        tmpPh = Seq.GetPhaseByName("Cool A")
                        tmpPh.OutMode(tmp) = "OFF"
                        tmpPh = Seq.GetPhaseByName("Cool B")
                        tmpPh.OutMode(tmp) = "OFF"
                        Exit For
                    End If
                End If
            Next
            Cnt += 1
        End If

        ' TY-24A is added when MagneticDrive is 0, the opposite sense of the other option checks,
        ' and runs at 20 percent only through Heat A, Heat B and Steril.
        If UnitIni(Unit).MagneticDrive = 0 Then
            Seq.AddOutputs(Cnt + 1)
            tmpout = Seq.Output(Cnt + 1)
            tmpout.Name = "TY-24A"
            tmpout.OutMod = 0
            tmpout.OutDev = 7
            tmpout.CtrlLoop = -1
            tmpout.CtrlSP = 0
            tmpout.Period = 10000
            tmpPh = Seq.GetPhaseByName("Growth")
            tmpPh.OutMode(Cnt + 1) = "OFF"
            tmpPh = Seq.GetPhaseByName("Drain")
            tmpPh.OutMode(Cnt + 1) = "OFF"
            tmpPh = Seq.GetPhaseByName("Heat A")
            tmpPh.OutMode(Cnt + 1) = "ON"
            tmpPh.OutPct(Cnt + 1) = 20
            tmpPh = Seq.GetPhaseByName("Heat B")
            tmpPh.OutMode(Cnt + 1) = "ON"
            tmpPh.OutPct(Cnt + 1) = 20
            tmpPh = Seq.GetPhaseByName("Steril")
            tmpPh.OutMode(Cnt + 1) = "ON"
            tmpPh.OutPct(Cnt + 1) = 20
            tmpPh = Seq.GetPhaseByName("Cool A")
            tmpPh.OutMode(Cnt + 1) = "OFF"
            tmpPh = Seq.GetPhaseByName("Cool B")
            tmpPh.OutMode(Cnt + 1) = "OFF"
            Cnt += 1
        End If

        ' TY-4A runs at 100 percent in Growth and both cooling phases and is off from Drain
        ' through Steril.
        If UnitIni(Unit).ExhaustCondenser = 1 Then
            Seq.AddOutputs(Cnt + 1)
            tmpout = Seq.Output(Cnt + 1)
            tmpout.Name = "TY-4A"
            tmpout.OutMod = 4
            tmpout.OutDev = 11
            tmpout.CtrlLoop = -1
            tmpout.CtrlSP = 0
            tmpout.Period = 10000
            tmpPh = Seq.GetPhaseByName("Growth")
            tmpPh.OutMode(Cnt + 1) = "ON"
            tmpPh.OutPct(Cnt + 1) = 100
            tmpPh = Seq.GetPhaseByName("Drain")
            tmpPh.OutMode(Cnt + 1) = "OFF"
            tmpPh = Seq.GetPhaseByName("Heat A")
            tmpPh.OutMode(Cnt + 1) = "OFF"
            tmpPh = Seq.GetPhaseByName("Heat B")
            tmpPh.OutMode(Cnt + 1) = "OFF"
            tmpPh = Seq.GetPhaseByName("Steril")
            tmpPh.OutMode(Cnt + 1) = "OFF"
            tmpPh = Seq.GetPhaseByName("Cool A")
            tmpPh.OutMode(Cnt + 1) = "ON"
            tmpPh.OutPct(Cnt + 1) = 100
            tmpPh = Seq.GetPhaseByName("Cool B")
            tmpPh.OutMode(Cnt + 1) = "ON"
            tmpPh.OutPct(Cnt + 1) = 100
            Cnt += 1
        End If

        ' These hold the indices of TY-17A and TY-5B, where zero means not found; a later
        ' duplicate name overwrites an earlier match.
        Dim condCool, restrictCool As Integer
        condCool = 0
        restrictCool = 0
        For i = 1 To Cnt
            If Seq.Output(i).Name = "TY-17A" Then
                condCool = i
            ElseIf Seq.Output(i).Name = "TY-5B" Then
                restrictCool = i
            End If
        Next

        ' CoolingMode 1 leaves TY-17A at its default and turns TY-5B off in Cool B and Growth, and
        ' any other mode does the reverse. If either output is missing, only a message is shown
        ' and the sequence is still written.
        If UnitIni(Unit).CoolingMode = 1 Then
            If condCool > 0 And restrictCool > 0 Then
                tmpPh = Seq.GetPhaseByName("Cool B")
                tmpPh.OutMode(condCool) = "DEF"
                tmpPh.OutMode(restrictCool) = "OFF"
                tmpPh = Seq.GetPhaseByName("Growth")
                tmpPh.OutMode(condCool) = "DEF"
                tmpPh.OutMode(restrictCool) = "OFF"
            Else
                MsgBox("Failed to Set Cooling Mode Sequence")
            End If
        ElseIf condCool > 0 And restrictCool > 0 Then
            tmpPh = Seq.GetPhaseByName("Cool B")
            tmpPh.OutMode(condCool) = "OFF"
            tmpPh.OutMode(restrictCool) = "DEF"
            tmpPh = Seq.GetPhaseByName("Growth")
            tmpPh.OutMode(condCool) = "OFF"
            tmpPh.OutMode(restrictCool) = "DEF"
        Else
            MsgBox("Failed to Set Cooling Mode Sequence")
        End If

        ' With fewer than two TMFCs, GasMix1 to GasMix4 are appended; NumTMFCs is not among the
        ' fields that FillUnitIni reads.
        If UnitIni(Unit).NumTMFCs < 2 Then
            For i = 1 To 4
                AddGasMixToSter(i, Cnt + 1, Seq)
                Cnt += 1
            Next
        End If

        ' Overlay gas mixes GasMix5 to GasMix8 are added only for Cell Culture units with overlay
        ' mix; the same condition below then appends TY-35A and TY-35B after them.
        If UnitIni(Unit).OvlyMix = 1 And UnitIni(Unit).ControlMode = "Cell Culture" Then
            For i = 5 To 8
                AddGasMixToSter(i, Cnt + 1, Seq)
                Cnt += 1
            Next
        End If

        ' TY-35A and TY-35B both use control loop 1 with setpoint 121, and TY-35B is the only
        ' output in this routine put in CTRL mode, during Steril.
        If UnitIni(Unit).OvlyMix = 1 And UnitIni(Unit).ControlMode = "Cell Culture" Then
            Seq.AddOutputs(Cnt + 1)
            tmpout = Seq.Output(Cnt + 1)
            tmpout.Name = "TY-35A"
            tmpout.OutMod = 4
            tmpout.OutDev = 3
            tmpout.CtrlLoop = 1
            tmpout.CtrlSP = 121
            tmpout.Period = 10000
            tmpPh = Seq.GetPhaseByName("Growth")
            tmpPh.OutMode(Cnt + 1) = "OFF"
            tmpPh = Seq.GetPhaseByName("Drain")
            tmpPh.OutMode(Cnt + 1) = "OFF"
            tmpPh = Seq.GetPhaseByName("Heat A")
            tmpPh.OutMode(Cnt + 1) = "ON"
            tmpPh.OutPct(Cnt + 1) = 100
            tmpPh = Seq.GetPhaseByName("Heat B")
            tmpPh.OutMode(Cnt + 1) = "ON"
            tmpPh.OutPct(Cnt + 1) = 100
            tmpPh = Seq.GetPhaseByName("Steril")
            tmpPh.OutMode(Cnt + 1) = "ON"
            tmpPh.OutPct(Cnt + 1) = 100
            tmpPh = Seq.GetPhaseByName("Cool A")
            tmpPh.OutMode(Cnt + 1) = "OFF"
            tmpPh = Seq.GetPhaseByName("Cool B")
            tmpPh.OutMode(Cnt + 1) = "OFF"
            Cnt += 1

            Seq.AddOutputs(Cnt + 1)
            tmpout = Seq.Output(Cnt + 1)
            tmpout.Name = "TY-35B"
            tmpout.OutMod = 4
            tmpout.OutDev = 10
            tmpout.CtrlLoop = 1
            tmpout.CtrlSP = 121
            tmpout.Period = 10000
            tmpPh = Seq.GetPhaseByName("Growth")
            tmpPh.OutMode(Cnt + 1) = "ON"
            tmpPh.OutPct(Cnt + 1) = 100
            tmpPh = Seq.GetPhaseByName("Drain")
            tmpPh.OutMode(Cnt + 1) = "OFF"
            tmpPh = Seq.GetPhaseByName("Heat A")
            tmpPh.OutMode(Cnt + 1) = "OFF"
            tmpPh = Seq.GetPhaseByName("Heat B")
            tmpPh.OutMode(Cnt + 1) = "ON"
            tmpPh.OutPct(Cnt + 1) = 100
            tmpPh = Seq.GetPhaseByName("Steril")
            tmpPh.OutMode(Cnt + 1) = "CTRL"
            tmpPh.OutPct(Cnt + 1) = 100
            tmpPh = Seq.GetPhaseByName("Cool A")
            tmpPh.OutMode(Cnt + 1) = "OFF"
            tmpPh = Seq.GetPhaseByName("Cool B")
            tmpPh.OutMode(Cnt + 1) = "OFF"
            Cnt += 1

        End If
        ' The result is written to the unit's file name and then flushed.
        Seq.WriteSeqConfig("D:\Active\510STERCFG" & CStr(Unit) & ".XML")
        FlushFileToDisk("D:\Active\510STERCFG" & CStr(Unit) & ".XML")


    End Sub

    ''' <summary>
    ''' Appends the output GasMix&lt;GasNum&gt; at OutNum with module 3, CtrlLoop -1 and a 2000
    ''' period instead of the 10000 used for the other added outputs. It sits at its default in
    ''' Growth and is off from Drain through Steril.
    ''' </summary>
    Private Sub AddGasMixToSter(ByVal GasNum As Integer, ByVal OutNum As Integer, ByVal Seq As clsSequencer)
        Dim tOut As clsOutputCtrl
        Dim tMix As clsPhase
        Seq.AddOutputs(OutNum)
        tOut = Seq.Output(OutNum)
        tOut.Name = "GasMix" & CStr(GasNum)
        tOut.OutMod = 3
        ' The first four are mapped in reverse: GasNum 1 to 4 give devices 3, 2, 1 and 0, while 5
        ' to 8 give 4 to 7, so all eight use distinct devices 0 to 7.
        If GasNum < 5 Then
            tOut.OutDev = 4 - GasNum
        Else
            tOut.OutDev = GasNum - 1
        End If
        tOut.CtrlLoop = -1
        tOut.CtrlSP = 0
        tOut.Period = 2000

        tMix = Seq.GetPhaseByName("Growth")
        tMix.OutMode(OutNum) = "DEF"
        tMix = Seq.GetPhaseByName("Drain")
        tMix.OutMode(OutNum) = "OFF"
        tMix = Seq.GetPhaseByName("Heat A")
        tMix.OutMode(OutNum) = "OFF"
        tMix = Seq.GetPhaseByName("Heat B")
        tMix.OutMode(OutNum) = "OFF"
        tMix = Seq.GetPhaseByName("Steril")
        tMix.OutMode(OutNum) = "OFF"
        ' Only GasMix1 runs in the cooling phases; every other mix, including the overlay GasMix5,
        ' stays off there.
        If GasNum = 1 Then
            'air runs during cool A & cool B
            tMix = Seq.GetPhaseByName("Cool A")
            tMix.OutMode(OutNum) = "ON"
            tMix.OutPct(OutNum) = 100
            tMix = Seq.GetPhaseByName("Cool B")
            tMix.OutMode(OutNum) = "ON"
            tMix.OutPct(OutNum) = 100
        Else
            tMix = Seq.GetPhaseByName("Cool A")
            tMix.OutMode(OutNum) = "OFF"
            tMix = Seq.GetPhaseByName("Cool B")
            tMix.OutMode(OutNum) = "OFF"
        End If

    End Sub

End Module
