' Loads one unit's controller settings from the text file D:\Active\CONTROL<n>.CFG into UnitIni,
' creating that file from a default definition when it is absent and restoring or creating a
' calibration backup before parsing. SetBioCmd pushes SCADA settings from MainIni onto a
' controller object, and it copies the ModbusAddress that FillUnitIni stores in UnitIni.
' SaveIniValue and SaveControlIniValue rewrite one key=value entry in the main or per-unit
' configuration text by splitting the file around the first match. CreateNewINIFile regenerates a
' main configuration file with fixed defaults. The loop-output routines map an A/B index onto a
' field name and pass the value to SaveDBValue. Shared state includes UnitIni, MainIni,
' objController, MsgFlag, bHasHdw and EvLogger.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.IO.Ports
Imports System.Environment
Imports System.Security.Principal
Imports B310CTRL.GlobalMembers
Imports System.Runtime.InteropServices
Imports System.Management
Imports System.Xml

Imports B310CTRL

Partial Module Module1


    ''' <summary>
    ''' The order of steps matters: select a controller, make sure the CFG file exists, reconcile
    ''' calibration backups, then load and parse the [CONTROLLER] section. Any exception is logged
    ''' and not rethrown, so fields after the failing step keep their previous values.
    ''' </summary>
    Public Sub FillUnitIni(ByVal i As Integer)
        ' *************************************************************************
        ' fill Module-level structure with system config data from file

        ' *************************************************************************
        Dim SubStr As String = ""
        Dim Pos As Integer = 0
        Dim sOvl As String = ""
        Dim lPos As Integer = 0
        Dim nPos As Integer
        Dim sGroup As Object
        Dim sField As String = ""
        Dim sData As String
        Dim sFile As String
        Dim sBackup As String
        Dim sOriginal As String
        Dim sValue As String
        Dim sGroupData As String = ""
        Dim sCurrent As String
        Dim sMkLogMsg As String = ""
        Dim sItem As String = ""
        Dim diff As Integer
        Dim sZone As String
        Dim sOvly As String

        ' MsgFlag is False only for unit 0, so only the first unit can show the "defaulting"
        ' notice; CheckSterSeqFile reads the same flag.
        MsgFlag = IIf(i = 0, False, True)

        Try
            ' Picks the first of Controllers(0) to Controllers(3) whose UnitType is not -1 and
            ' places it in objController(0). For example, if 0 and 1 are -1 and 2 has type 5,
            ' Controllers(2) is used and the UnitType is set to 5. If all four are -1,
            ' Controllers(3) is used with UnitType forced to 0.
            If Not objControlBus Is Nothing Then
                objController(0) = objControlBus.Controllers(0)

                Select Case objControlBus.Controllers(0).UnitType
                    Case -1
                        objController(0) = objControlBus.Controllers(1)
                        Select Case objControlBus.Controllers(1).UnitType
                            Case -1
                                objController(0) = objControlBus.Controllers(2)
                                Select Case objControlBus.Controllers(2).UnitType
                                    Case -1
                                        objController(0) = objControlBus.Controllers(3)
                                        If objControlBus.Controllers(3).UnitType = -1 Then
                                            objController(0).UnitType = 0
                                        Else
                                            objController(0).UnitType = objControlBus.Controllers(3).UnitType
                                        End If
                                    Case Else
                                        objController(0).UnitType = objControlBus.Controllers(2).UnitType
                                End Select
                            Case Else
                                objController(0).UnitType = objControlBus.Controllers(1).UnitType
                        End Select
                End Select

                ' Both branches use the same default definition, which is the source copied when
                ' the unit's CFG file is missing.
                gsDefFile = "C:\DORVONIA\Locked\BF115CONTROL.DEF"

            Else
                ' With no bus object, the user is told, but loading still goes on from the config
                ' files.
                MsgBox("Controller Object Not Found")
                gsDefFile = "C:\DORVONIA\Locked\BF115CONTROL.DEF"
            End If

            ' determine whether we need original or current system settings
            sFile = "CONTROL" & CStr(i) & ".CFG"
            ' The unit index is part of each name; for example, i = 2 gives CONTROL2.CFG and
            ' CalibrationBackup2.dat.
            sBackup = "CalibrationBackup" & CStr(i) & ".dat"
            '
            ' if current config file does not exist, copy Original defaults
            ' to the "current" folder
            '
            If Not VB.UCase(Dir("D:\Active\" & sFile)) = VB.UCase(sFile) Then
                ' Reached when Dir does not return the file's name, meaning the CFG file is
                ' absent. The notice shows at most once, because MsgFlag is set right after it.
                If Not MsgFlag Then
                    MsgBox("Starting up without previous configuration file. Defaulting to Original Settings...", 64, "Restoring Default Configuration")
                    MsgFlag = True
                End If
                ' The file is flushed right after the copy, so it is on disk before the backup
                ' steps and LoadIniFile read it.
                FileCopy(gsDefFile, "D:\Active\" & sFile)
                FlushFileToDisk("D:\Active\" & sFile)
            Else
                '
                ' validate existing config file against
                ' default file
                '
                ValidateConfigFile(i)

            End If

            '
            ' if a backup file exists, copy it into the current file store
            ' else, dump copy of file as backup file
            '
            If File.Exists("D:\Active\" & sBackup) Then
                ' An existing backup takes precedence: the three Retrieve calls run before
                ' LoadIniFile, so the parsed values include the restored calibration data, and the
                ' CFG file is flushed afterwards.
                RetrieveTMFCCalBackup(i)
                RetrieveBF115Backup(i)
                RetrieveLoopCalBackup(i)
                FlushFileToDisk("D:\Active\" & sFile)
            Else
                ' With no backup yet, the current calibration data is copied out and the new
                ' backup file is flushed, so the next start takes the Retrieve branch.
                CopyTMFCCalToBackup(i)
                CopyBF115ToBackup(i)
                CopyLoopCalToBackup(i)
                FlushFileToDisk("D:\Active\" & sBackup)
            End If
            ' The whole file is held as one string; every lookup below searches it.
            sData = LoadIniFile("D:\Active\" & sFile)

            '
            ' retrieve config file for specified unit
            '
            sGroup = "[CONTROLLER]"
            ' InStr is 1-based and returns 0 when the header is missing; the sub then exits before
            ' any UnitIni field changes.
            Pos = InStr(sData, CStr(sGroup))
            If Pos = 0 Then
                MsgBox("Config File Error", 16, "ERROR - CONTROLLER Section Not Found") : Exit Sub
            Else
                ' Pos + Len(sGroup) + 2 skips the header and a two-character line break. For
                ' example, with a 100-character file and the header at 1, diff = 100 - 14 = 86 and
                ' Mid takes characters 15 to 100. That is everything after the header, including
                ' any later sections.
                diff = Len(sData) - (Pos + Len(sGroup) + 1)
                If diff > 0 Then
                    sGroupData = Mid(sData, Pos + Len(sGroup) + 2, Len(sData) - (Pos + Len(sGroup) + 1))
                Else
                    sGroupData = ""
                End If
            End If

            ' These four text fields are stored exactly as GetString returns them, with no
            ' validation.
            UnitIni(i).UnitName = GetString(sGroupData, "UnitName")
            UnitIni(i).ControlMode = GetString(sGroupData, "ControlMode")
            UnitIni(i).CfgFileRev = GetString(sGroupData, "Revision")
            UnitIni(i).RecipeFile = GetString(sGroupData, "RecipeFile")

            ' Each numeric field follows the same pattern: a missing or non-numeric value becomes
            ' 0. IsNumeric keeps CInt from throwing, which would otherwise abort the rest of the
            ' parse through the Catch.
            sItem = GetString(sGroupData, "AuxpHMode")
            If IsNumeric(sItem) Then
                UnitIni(i).AuxpHMode = CInt(sItem)
            Else
                UnitIni(i).AuxpHMode = 0
            End If
            sItem = GetString(sGroupData, "VesselSize")
            If IsNumeric(sItem) Then
                UnitIni(i).VesselSize = CInt(sItem)
            Else
                UnitIni(i).VesselSize = 0
            End If
            sItem = GetString(sGroupData, "GasMixMode")
            If IsNumeric(sItem) Then
                UnitIni(i).GasMixMode = CInt(sItem)
            Else
                UnitIni(i).GasMixMode = 0
            End If
            sItem = GetString(sGroupData, "AFSAddress")
            If IsNumeric(sItem) Then
                UnitIni(i).AFSAddress = CInt(sItem)
            Else
                UnitIni(i).AFSAddress = 0
            End If
            sItem = GetString(sGroupData, "ModbusAddress")
            If IsNumeric(sItem) Then
                UnitIni(i).ModbusAddress = CInt(sItem)
            Else
                UnitIni(i).ModbusAddress = 0
            End If
            sItem = GetString(sGroupData, "LastLoopNumber")
            If IsNumeric(sItem) Then
                UnitIni(i).LastLoopNumber = CInt(sItem)
            Else
                UnitIni(i).LastLoopNumber = 0
            End If
            ' CSng keeps fractional flow values, where CInt would round them.
            sItem = GetString(sGroupData, "MixFlow")
            If IsNumeric(sItem) Then
                UnitIni(i).MixFlow = CSng(sItem)
            Else
                UnitIni(i).MixFlow = 0
            End If
            sItem = GetString(sGroupData, "OverlayMix")
            If IsNumeric(sItem) Then
                UnitIni(i).OvlyMix = CInt(sItem)
            Else
                UnitIni(i).OvlyMix = 0
            End If
            sItem = GetString(sGroupData, "OverlayTMFC")
            If IsNumeric(sItem) Then
                UnitIni(i).OvlyTMFC = CInt(sItem)
            Else
                UnitIni(i).OvlyTMFC = 0
            End If
            sItem = GetString(sGroupData, "GasMixCycleTime")
            If IsNumeric(sItem) Then
                UnitIni(i).GasMixCycleTime = CInt(sItem)
            Else
                UnitIni(i).GasMixCycleTime = 0
            End If
            sItem = GetString(sGroupData, "GasMixOffTime")
            If IsNumeric(sItem) Then
                UnitIni(i).GasMixOffTime = CInt(sItem)
            Else
                UnitIni(i).GasMixOffTime = 0
            End If
            sItem = GetString(sGroupData, "TMFCModule")
            If IsNumeric(sItem) Then
                UnitIni(i).TMFCMod = CInt(sItem)
            Else
                UnitIni(i).TMFCMod = 0
            End If
            sItem = GetString(sGroupData, "FoamModule")
            If IsNumeric(sItem) Then
                UnitIni(i).FoamMod = CInt(sItem)
            Else
                UnitIni(i).FoamMod = 0
            End If
            sItem = GetString(sGroupData, "GasMixModule")
            If IsNumeric(sItem) Then
                UnitIni(i).GasMixMod = CInt(sItem)
            Else
                UnitIni(i).GasMixMod = 0
            End If
            sItem = GetString(sGroupData, "PumpsModule")
            If IsNumeric(sItem) Then
                UnitIni(i).PumpsMod = CInt(sItem)
            Else
                UnitIni(i).PumpsMod = 0
            End If
            sItem = GetString(sGroupData, "pHDOModule")
            If IsNumeric(sItem) Then
                UnitIni(i).pHDOMod = CInt(sItem)
            Else
                UnitIni(i).pHDOMod = 0
            End If
            ' This is the only scalar with a nonzero fallback: 0.5 when the value is missing or
            ' not numeric.
            sItem = GetString(sGroupData, "DOAgitCascLinearity")
            If IsNumeric(sItem) Then
                UnitIni(i).DOAgitCascLin = CSng(sItem)
            Else
                UnitIni(i).DOAgitCascLin = 0.5
            End If
            sItem = GetString(sGroupData, "OITLocked")
            If IsNumeric(sItem) Then
                UnitIni(i).OITLocked = CInt(sItem)
            Else
                UnitIni(i).OITLocked = 0
            End If

            ' ReDim gives each array UnitAirMixTubes + 1 elements (0 to UnitAirMixTubes) and
            ' discards earlier contents; TMFCIdent is sized here but not filled.
            ReDim UnitIni(i).TMFCIdent(UnitAirMixTubes)
            ReDim UnitIni(i).TMFCOffset(UnitAirMixTubes)
            ReDim UnitIni(i).TMFCCalGain(UnitAirMixTubes)
            ReDim UnitIni(i).TMFCZeroStd(UnitAirMixTubes)

            ' Index 0 uses the key part "Ovl" and the others use the number. For example, nPos = 0
            ' reads TMFCOvlOffset, while nPos = 2 reads TMFC2Offset, TMFC2ZeroStd and
            ' TMFC2CalGain. Offset is parsed as an integer; ZeroStd and CalGain are parsed as
            ' singles.
            For nPos = 0 To UnitAirMixTubes
                If nPos = 0 Then
                    sOvl = "Ovl"
                Else
                    sOvl = CStr(nPos)
                End If
                sItem = GetString(sGroupData, "TMFC" & sOvl & "Offset")
                If IsNumeric(sItem) Then
                    UnitIni(i).TMFCOffset(nPos) = CInt(sItem)
                Else
                    UnitIni(i).TMFCOffset(nPos) = 0
                End If
                sItem = GetString(sGroupData, "TMFC" & sOvl & "ZeroStd")
                If IsNumeric(sItem) Then
                    UnitIni(i).TMFCZeroStd(nPos) = CSng(sItem)
                Else
                    UnitIni(i).TMFCZeroStd(nPos) = 0
                End If
                sItem = GetString(sGroupData, "TMFC" & sOvl & "CalGain")
                If IsNumeric(sItem) Then
                    UnitIni(i).TMFCCalGain(nPos) = CSng(sItem)
                Else
                    UnitIni(i).TMFCCalGain(nPos) = 0
                End If
            Next
            ' The two port settings follow the same default-to-0 rule as the other numeric fields.
            sItem = GetString(sGroupData, "SSpHPort")
            If IsNumeric(sItem) Then
                UnitIni(i).SSpHPort = CInt(sItem)
            Else
                UnitIni(i).SSpHPort = 0
            End If
            sItem = GetString(sGroupData, "SSDOPort")
            If IsNumeric(sItem) Then
                UnitIni(i).SSDOPort = CInt(sItem)
            Else
                UnitIni(i).SSDOPort = 0
            End If

        Catch ex As Exception
            ' Errors here are only logged, and only when a logger exists; no message box is shown,
            ' unlike the other routines in this module.
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Errors, clsQUAVOVEXEventLogger.LogTargets.Host, ex.Message() & ex.StackTrace())
            End If
        End Try

    End Sub

    ''' <summary>
    ''' The XML name depends on the unit type: type 1 gives 415STERCFG&lt;n&gt;.XML and type 2 gives
    ''' 510STERCFG&lt;n&gt;.XML. For example, unit 0 of type 2 gives 510STERCFG0.XML. The notice
    ''' appears only when the file is missing, ForceCopy is False and MsgFlag is False. Exceptions
    ''' are swallowed silently.
    ''' </summary>
    Public Sub CheckSterSeqFile(ByVal Unit As Integer, Optional ByVal ForceCopy As Boolean = False)
        Dim sFile As String

        Try
            If UnitIni(Unit).UnitType = 1 Then
                sFile = "415STERCFG" & CStr(Unit) & ".XML"
            ElseIf UnitIni(Unit).UnitType = 2 Then
                sFile = "510STERCFG" & CStr(Unit) & ".XML"
            End If

            If ForceCopy = True Or VB.UCase(Dir("D:\Active\" & sFile)) <> VB.UCase(sFile) Then
                If Not ForceCopy And Not MsgFlag Then
                    MsgBox("Starting without previous sterilize configuration file. Defaulting to Original Settings...", 64, "Restoring Default Configuration")
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Does nothing unless hardware is present and the controller object exists. It maps
    ''' MainIni.SCADAMode onto a mode/connection pair and then updates the controller's SCADA port
    ''' object.
    ''' </summary>
    Public Sub SetBioCmd(ByVal icont As Integer)
        Dim conMode As String
        Dim conConnect As String
        Try
            If bHasHdw Then
                If Not objController(icont) Is Nothing Then
                    ' An address of 32 or more is not copied, so the controller keeps the address
                    ' it already holds.
                    If UnitIni(icont).ModbusAddress < 32 Then
                        objController(icont).ModbusAddress = UnitIni(icont).ModbusAddress
                    End If

                    Select Case MainIni.SCADAMode
                        ' Mode 1 means serial Modbus and mode 2 means socket Modbus; both use the
                        ' protocol name "Modbus".
                        Case 1  'serial
                            conMode = "Modbus"
                            conConnect = "Serial"
                        Case 2
                            conMode = "Modbus"
                            conConnect = "Socket"
                        ' Any other mode is reset to serial. For example, 0 becomes 1 and is
                        ' written back through SaveIniValue, so the main config agrees on the next
                        ' load.
                        Case Else
                            conMode = "Modbus"
                            conConnect = "Serial"
                            MainIni.SCADAMode = 1
                            SaveIniValue("SCADAMode", CStr(MainIni.SCADAMode))
                    End Select

                    ' Each port property is assigned only when it differs from the computed value.
                    If objController(icont).SCADAPortObj.SCADAMode <> conMode Then
                        objController(icont).SCADAPortObj.SCADAMode = conMode
                    End If
                    If objController(icont).SCADAPortObj.SCADACommPort <> MainIni.SCADACommPort Then
                        objController(icont).SCADAPortObj.SCADACommPort = MainIni.SCADACommPort
                    End If
                    If objController(icont).SCADAPortObj.SCADATCPPort <> MainIni.SCADATCPPort Then
                        objController(icont).SCADAPortObj.SCADATCPPort = MainIni.SCADATCPPort
                    End If
                    If objController(icont).SCADAPortObj.SCADAConnection <> conConnect Then
                        objController(icont).SCADAPortObj.SCADAConnection = conConnect
                    End If
                    ' SoftRTS is cleared on every call, whatever its current value.
                    objController(icont).SCADAPortObj.SoftRTS = False
                End If
            End If
        Catch e As Exception
            MsgBox(e.Message() & vbNewLine & vbNewLine & e.StackTrace, 16, "ERROR:Module1-SetBioCmd")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Errors, clsQUAVOVEXEventLogger.LogTargets.Host, e.Message() & e.StackTrace())
            End If
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Works on D:\Active\DORVONIA.CFG, or on the locked DEF file when that CFG is absent. It
    ''' replaces the text between the first "=" after Sitem and the next line break.
    ''' </summary>
    Public Sub SaveIniValue(ByVal Sitem As String, ByVal sNewValue As String)
        ' *************************************************************************
        ' saves ini value pointed to by Sitem to value pointed to by sNewValue
        ' *************************************************************************
        Dim Pos As Integer = 0
        Dim sOvl As String = ""
        Dim lPos As Integer = 0
        Dim nPos As Integer
        Dim sGroup As Object
        Dim sField As String = ""
        Dim sData As String
        Dim sFile As String
        Dim sOriginal As String = ""
        Dim sValue As String
        Dim sGroupData As String = ""
        Dim sCurrent As String
        Dim sHeadData As String = ""
        Dim sTailData As String = ""
        Dim sTest As String = ""


        Try
            sFile = "D:\Active\DORVONIA.CFG"
            ' Dir returns the bare file name when the file exists; the comparison is in upper
            ' case.
            If UCase(Dir(sFile)) <> "DORVONIA.CFG" Then
                sFile = "C:\DORVONIA\Locked\DORVONIA.DEF"
            End If

            'load the config.cfg file into memory
            sCurrent = LoadIniFile(sFile)

            '
            ' retrieve current info into config file
            '
            sGroup = Sitem
            ' The first occurrence of Sitem anywhere in the text is the one edited, even when it
            ' appears inside another key or value.
            Pos = InStr(sCurrent, CStr(sGroup))
            If Pos = 0 Then
                MsgBox(sGroup & " not found.", 16, "ERROR - Loop Section Not Found")
                Exit Sub
            Else
                ' The "=" search starts at the key's position, so it finds that key's own
                ' separator when the key is followed by one on its line.
                Pos = InStr(Pos, sCurrent, "=")
                If Pos = 0 Then
                    MsgBox("= not found") : Exit Sub
                End If

                sTest = vbNewLine
                ' The edited line must end with a line break. If the last line has no trailing
                ' newline, lPos is 0 and the sub exits without writing.
                lPos = InStr(Pos, sCurrent, sTest)

                If lPos = 0 Then
                    MsgBox("Invalid Filename!", 16, "ERROR - Loop Section Not Found")
                    Exit Sub
                End If
                ' For the text "A=1", newline, "B=22", newline (11 characters) and Sitem "B": Pos
                ' = 7 and lPos = 10. The head is characters 1 to 6, the original is "=22", and the
                ' tail is the final line break (11 - 9 = 2 characters). A new value of "5" gives
                ' "B=5".
                sHeadData = Mid(sCurrent, 1, Pos - 1)
                sOriginal = Mid(sCurrent, Pos, lPos - Pos)
                sTailData = Mid(sCurrent, lPos, Len(sCurrent) - (Len(sHeadData) + Len(sOriginal)))
                sValue = "=" & sNewValue
            End If
            ' reconstruct current settings into a new ini file

            sCurrent = sHeadData & sValue & sTailData
            ' The result is written back to the path it was read from, which is the locked DEF
            ' file when the CFG was missing.
            WriteTextFile(sFile, sCurrent, True)

        Catch ex As Exception
            MsgBox(ex.Message() & vbNewLine & vbNewLine & ex.StackTrace, 16, "ERROR:Module1-SaveINIValue")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Errors, clsQUAVOVEXEventLogger.LogTargets.Host, ex.Message() & ex.StackTrace())
            End If
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Uses the same split-and-rebuild method as SaveIniValue, but on the unit's
    ''' CONTROL&lt;n&gt;.CFG. A missing file is first created from CONTROL.DEF and flushed.
    ''' </summary>
    Public Sub SaveControlIniValue(ByVal Unit As Integer, ByVal Sitem As String, ByVal sNewValue As String)
        ' *************************************************************************
        ' saves ini value pointed to by Sitem to value pointed to by sNewValue
        ' *************************************************************************
        Dim Pos As Integer = 0
        Dim sOvl As String = ""
        Dim lPos As Integer = 0
        Dim nPos As Integer
        Dim sGroup As Object
        Dim sField As String = ""
        Dim sData As String
        Dim sFile As String
        Dim sOriginal As String = ""
        Dim sValue As String
        Dim sGroupData As String = ""
        Dim sCurrent As String
        Dim sHeadData As String = ""
        Dim sTailData As String = ""
        Dim sTest As String = ""


        Try
            sFile = "CONTROL" & CStr(Unit) & ".CFG"
            ' sFile is already upper case, so the upper-cased Dir result matches it only when the
            ' file exists.
            If UCase(Dir("D:\Active\" & sFile)) <> sFile Then
                FileCopy("C:\DORVONIA\Locked\CONTROL.DEF", "D:\Active\" & sFile)
                FlushFileToDisk("D:\Active\" & sFile)
            End If

            'load the config.cfg file into memory
            sCurrent = LoadIniFile("D:\Active\" & sFile)

            '
            ' retrieve current info into config file
            '
            sGroup = Sitem
            ' The search covers the whole file, not one section, so the first occurrence of the
            ' key text is the one edited.
            Pos = InStr(sCurrent, CStr(sGroup))
            If Pos = 0 Then
                MsgBox(sGroup & " not found.", 16, "ERROR - Loop Section Not Found")
                Exit Sub
            Else
                Pos = InStr(Pos, sCurrent, "=")
                If Pos = 0 Then
                    MsgBox("= not found") : Exit Sub
                End If

                sTest = vbNewLine
                ' As in SaveIniValue, a key on a last line with no line break makes lPos 0, and
                ' nothing is written.
                lPos = InStr(Pos, sCurrent, sTest)

                If lPos = 0 Then
                    MsgBox("Invalid Filename!", 16, "ERROR - Loop Section Not Found")
                    Exit Sub
                End If
                ' The head keeps everything before "=", and the tail starts at the line break, so
                ' only the old value text is replaced.
                sHeadData = Mid(sCurrent, 1, Pos - 1)
                sOriginal = Mid(sCurrent, Pos, lPos - Pos)
                sTailData = Mid(sCurrent, lPos, Len(sCurrent) - (Len(sHeadData) + Len(sOriginal)))
                sValue = "=" & sNewValue
            End If
            ' reconstruct current settings into a new ini file

            sCurrent = sHeadData & sValue & sTailData
            WriteTextFile("D:\Active\" & sFile, sCurrent, True)

        Catch ex As Exception
            MsgBox(ex.Message() & vbNewLine & vbNewLine & ex.StackTrace, 16, "ERROR:Module1-SaveINIValue")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Errors, clsQUAVOVEXEventLogger.LogTargets.Host, ex.Message() & ex.StackTrace())
            End If
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Builds a minimal [NBSMAIN] section with fixed defaults (English, SCADA mode 1, comm port 2,
    ''' TCP port 2000), closed by [END]. An existing file is kept under the same name with a .DEF
    ''' extension before the new content is saved.
    ''' </summary>
    Public Sub CreateNewINIFile(ByVal sFile As String)
        ' *************************************************************************
        ' renames the current config file to a ReadOnly DEF file and replaces
        ' the current config file with a new one based on original DEF file
        ' *************************************************************************
        Dim i As Integer = 0
        Dim lPos As Integer = 0
        Dim nPos As Integer
        Dim sGroup As Object
        Dim sField As String = ""
        Dim sData As String
        Dim sFile2 As String = ""
        Dim sOriginal As String = ""
        Dim sValue As String
        Dim sGroupData As String = ""
        Dim sCurrent As String = ""

        Try


            'build string of config file values
            sData = "[NBSMAIN]" & vbNewLine
            sData = sData & "Language=" & "English" & vbNewLine
            sData = sData & "SCADAMode=1" & vbNewLine
            sData = sData & "SCADACommPort=2" & vbNewLine
            sData = sData & "SCADATCPPort=2000" & vbNewLine


            sCurrent = sData & "[END]" & vbNewLine


            ' Dir returns an empty string when the file does not exist; in that case no .DEF copy
            ' is made.
            If Not Dir(sFile) = "" Then


                ' For example, D:\Active\DORVONIA.CFG becomes D:\Active\DORVONIA.DEF.
                sFile2 = Path.ChangeExtension(sFile, ".DEF")
                FileCopy(sFile, sFile2)
                ' Kill runs only after FileCopy returns, so the old content exists as .DEF before
                ' the original is deleted.
                Kill(sFile)
            End If

            SaveIniFile(sFile, sCurrent)
        Catch ex As Exception
            MsgBox(ex.Message() & vbNewLine & vbNewLine & ex.StackTrace, 16, "ERROR:Module1-CreateNewINIFile")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Errors, clsQUAVOVEXEventLogger.LogTargets.Host, ex.Message() & ex.StackTrace())
            End If
        Finally

        End Try

    End Sub

    ' *************************************************
    ' Loop Operation Configuration change routines
    ' *************************************************
    Public Sub ChangeLoopOutputAction(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal iValue As String)
        ' The live loop object is updated only when hardware is present; the database value is
        ' saved in either case, with flush set to True.
        Dim sField As String = "OutputAction"
        '
        ' change configuration variables
        '
        Try
            If bHasHdw Then
                ' CInt throws on non-numeric text; the Catch then reports it, and SaveDBValue is
                ' skipped.
                goLoops(iUnit, iLoop).OutputAction = CInt(iValue)
            End If
            SaveDBValue(iUnit, iLoop, sField, iValue, True)
        Catch ex As Exception
            MsgBox(ex.Message() & vbNewLine & vbNewLine & ex.StackTrace, 16, "ERROR:Module1-ChgLoopOutAction")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Errors, clsQUAVOVEXEventLogger.LogTargets.Host, ex.Message() & ex.StackTrace())
            End If
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' An idx of 0 selects OutputTypeA and any other value selects OutputTypeB; for example, idx 1
    ''' gives OutputTypeB. The caller chooses Flush here, while the sibling routines always pass
    ''' True.
    ''' </summary>
    Public Sub ChangeLoopOutputType(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal idx As Integer, ByVal iValue As String, ByVal Flush As Boolean)
        Dim sField As String
        '
        ' change configuration variables
        '
        Try
            sField = "OutputType"
            If idx = 0 Then
                sField = sField & "A"
            Else
                sField = sField & "B"
            End If
            SaveDBValue(iUnit, iLoop, sField, iValue, Flush)
        Catch ex As Exception
            MsgBox(ex.Message() & vbNewLine & vbNewLine & ex.StackTrace, 16, "ERROR:Module1-ChgLoopOutType")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Errors, clsQUAVOVEXEventLogger.LogTargets.Host, ex.Message() & ex.StackTrace())
            End If
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' The letter goes in the middle of the name: idx 0 gives OutputADevice and any other index
    ''' gives OutputBDevice. Only the database value changes, not a live loop object.
    ''' </summary>
    Public Sub ChangeLoopOutputDevice(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal idx As Integer, ByVal iValue As String)
        Dim sField As String
        '
        ' change configuration variables
        '
        Try
            sField = "Output"
            If idx = 0 Then
                sField = sField & "A"
            Else
                sField = sField & "B"
            End If
            sField = sField & "Device"
            SaveDBValue(iUnit, iLoop, sField, iValue, True)


        Catch ex As Exception
            MsgBox(ex.Message() & vbNewLine & vbNewLine & ex.StackTrace, 16, "ERROR:Module1-ChgLpOutDevice")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Errors, clsQUAVOVEXEventLogger.LogTargets.Host, ex.Message() & ex.StackTrace())
            End If
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' idx 0 gives OutputModuleA and any other index gives OutputModuleB. The value is saved with
    ''' flush True, and no live loop object is touched.
    ''' </summary>
    Public Sub ChangeLoopOutputModule(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal idx As Integer, ByVal iValue As String)
        Dim sField As String
        '
        ' change configuration variables
        '
        Try
            sField = "OutputModule"
            If idx = 0 Then
                sField = sField & "A"
            Else
                sField = sField & "B"
            End If
            SaveDBValue(iUnit, iLoop, sField, iValue, True)
        Catch ex As Exception
            MsgBox(ex.Message() & vbNewLine & vbNewLine & ex.StackTrace, 16, "ERROR:Module1-ChgLpOutModule")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Errors, clsQUAVOVEXEventLogger.LogTargets.Host, ex.Message() & ex.StackTrace())
            End If
        Finally
        End Try

    End Sub

End Module
