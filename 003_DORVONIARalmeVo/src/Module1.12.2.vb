' Helpers for system upkeep and unit configuration: they preset gas-flow loop limits, tear a loop
' down, reboot Windows after enabling the shutdown privilege, look up default gains, keep the C:
' volume's Ewf protection enabled, merge an active config file against a template, and read and
' write per-unit calibration backup files. CheckEWFStatus runs registry fixes first, then checks
' the Ewf state, and calls CheckTSCalibration only when protection is on; every change path
' commits through the Ewf manager before calling RebootComputer. The marker files TSCalDone.txt
' and EwfDisabled.txt under D:\Active carry state across reboots. The Copy routines feed
' SaveCalibrationValue, whose CalibrationBackup<unit>.dat sections GetCalibrationItem reads back.
Option Strict Off
Option Explicit On

Imports DORVONIA.RalmeVo.clsB310Hardware
Imports DORVONIA.RalmeVo.clsConfig
Imports B310CTRL.clsB310Loop

Partial Module Module1

    ''' <summary>
    ''' Derives every range, limit and alarm field of a flow loop from its full-scale value in SLPM,
    ''' so one number sets up the whole loop.
    ''' </summary>
    Private Sub SetGasFloParams(ByRef LpCfg As clsLoopConfig, ByVal Scale As Single)
        With LpCfg
            ' Small scales get finer resolution: a scale of 5 shows 2 decimals and a scale of 5.1
            ' shows 1.
            If Scale <= 5 Then .DecimalPlaces = 2 Else .DecimalPlaces = 1
            .Units = "SLPM"
            .OnModeScale = Scale
            .SetpointHighLimit = Scale
            .CascadeHighLimit = Scale
            .DisplayHighLimit = Scale
            .TrendHigh = Scale
            ' Per-minute full scale turned into a per-second rate, e.g. Scale 30 gives 0.5.
            .CalFlowRate = Scale / 60
            ' Filter band is 1.5% of full scale, e.g. Scale 20 gives 0.3.
            .FilterBand = 0.015 * Scale
            .FilterGain = 0.25
            .ABSHigh = Scale
            .DEVHigh = Scale
            .DEVLow = Scale
        End With
    End Sub

    ''' <summary>
    ''' Deactivates the loop first, then clears both output assignments, the input assignment and
    ''' the input and output types, and finally sets loop type -1.
    ''' </summary>
    Public Sub RemoveLoop(ByVal iUnit As Integer, ByVal iLoop As Integer, ByVal Flush As Boolean)
        Call ChangeLoopActive(iUnit, iLoop, 0, False)
        Call ChangeLoopOutputAssignment(iUnit, iLoop, 1, 255, 0, 0, False)
        Call ChangeLoopOutputAssignment(iUnit, iLoop, 0, 255, 0, 0, False)
        Call ChangeLoopInputAssignment(iUnit, iLoop, 255, 0, 0, False)
        Call ChangeLoopInputType(iUnit, iLoop, 0, False)
        Call ChangeLoopOutputType(iUnit, iLoop, 0, 0, False)
        Call ChangeLoopOutputType(iUnit, iLoop, 1, 0, False)
        ' Flush is forwarded only to this last call; every earlier change passes False.
        Call ChangeLoopType(iUnit, iLoop, -1, Flush)
    End Sub

    ''' <summary>
    ''' Enables SeShutdownPrivilege on this process's token and then asks Windows to restart; each
    ''' failed step shows a message and stops before the restart call.
    ''' </summary>
    Public Sub RebootComputer()
        Dim hProcess As Integer
        Dim bRet As Boolean
        Dim hToken As Integer
        Dim tTokenPriv As TOKEN_PRIVILEGES
        Dim luidLocallyUniqueIdRemoteControl As LUID

        hProcess = GetCurrentProcess()
        ' The token is opened with the access needed to adjust its privileges; hToken is filled in
        ' by the call.
        bRet = OpenProcessToken(hProcess, 40, hToken)
        ' A Boolean compared with Nothing is compared with False, so this branch runs when the API
        ' call fails.
        If bRet = Nothing Then
            MsgBox("OpenProcessToken failed.")
            bRet = CloseHandle(hProcess)
            Exit Sub
        End If

        'Translate name of privelege into an identifer 
        'by which the system knows about this privilege
        bRet = LookupPrivilegeValue("", "SeShutdownPrivilege", luidLocallyUniqueIdRemoteControl)

        If bRet = Nothing Then
            MsgBox("LookupPrivilege failed.")
            bRet = CloseHandle(hToken)
            bRet = CloseHandle(hProcess)
            Exit Sub
        End If

        ' One privilege entry, built from the LUID just looked up, is passed to
        ' AdjustTokenPrivileges.
        tTokenPriv.PrivilegeCount = 1
        tTokenPriv.theLuid = luidLocallyUniqueIdRemoteControl
        tTokenPriv.Attributes = 2

        bRet = AdjustTokenPrivileges(hToken, 0, tTokenPriv, 0, 0, 0)
        If bRet = Nothing Then
            MsgBox("Adjust Privileges failed.")
            bRet = CloseHandle(hToken)
            bRet = CloseHandle(hProcess)
            Exit Sub
        End If
        ' Only reached once the shutdown privilege has been enabled on the token.
        bRet = ExitWindowsEx(6, 0)
        If bRet = Nothing Then
            MsgBox("Reboot failed")
            bRet = CloseHandle(hToken)
            bRet = CloseHandle(hProcess)
        End If
    End Sub

    ''' <summary>
    ''' Opens an existing file and asks Windows to write its cached data to disk; errors, including
    ''' a missing file, only show a message.
    ''' </summary>
    Public Sub FlushFileToDisk(ByVal sPath As String)
        Dim fs As System.IO.FileStream
        Dim sErr As String
        Try
            fs = New System.IO.FileStream(sPath, IO.FileMode.Open)
            If Not fs Is Nothing Then
                ' FlushFileBuffers returns zero on failure.
                If FlushFileBuffers(fs.Handle.ToInt32) = 0 Then
                    MsgBox("Flush To Disk failed")
                End If
                fs.Close()
            End If
        Catch ex As Exception
            sErr = ex.ToString
            MsgBox(sErr)
        End Try
    End Sub

    ''' <summary>
    ''' Reads one default gain from the DefGains.DEF text by building a slash-separated key, e.g.
    ''' UnitType 2, FermMode True, vessel 3, loop type 0 and gain "Kp" give
    ''' "UnitType2/Ferm/Vessel3/Temp/Kp=". A missing key, a non-numeric value or a value with no
    ''' carriage return after it yields 0.
    ''' </summary>
    Public Function GetDefGain(ByVal UnitType As Integer, ByVal FermMode As Boolean, ByVal LoopType As Integer, ByVal VesselSize As Integer, ByVal Gain As String) As Single
        Dim ival As Integer
        Dim sIniStr As String
        Dim sFilter As String
        Dim sValue As String

        ' Str puts a leading space before non-negative numbers; LTrim removes it so the key reads
        ' "UnitType2".
        sFilter = "UnitType" & LTrim(Str(UnitType)) & "/"
        If FermMode Then
            sFilter = sFilter & "Ferm/"
        Else
            sFilter = sFilter & "Cell/"
        End If
        ' The NormConst gain is keyed without a vessel segment.
        If StrComp(Gain, "NormConst") <> 0 Then
            sFilter = sFilter & "Vessel" & LTrim(Str(VesselSize)) & "/"
        End If
        ' Loop types other than 0, 1, 3, 4 and 14 add no segment, so the key goes straight from
        ' the vessel or mode part to the gain name.
        If LoopType = 0 Then
            sFilter = sFilter & "Temp/"
        ElseIf LoopType = 1 Then
            sFilter = sFilter & "Agit/"
        ElseIf LoopType = 3 Then
            sFilter = sFilter & "pH/"
        ElseIf LoopType = 4 Then
            sFilter = sFilter & "DO/"
        ElseIf LoopType = 14 Then
            sFilter = sFilter & "RedOx/"
        End If

        sFilter = sFilter & Gain & "="

        sIniStr = LoadIniFile("C:\DORVONIA\Locked\DefGains.DEF")

        ' Plain substring search over the whole file text; the first occurrence wins.
        ival = InStr(sIniStr, sFilter)
        If ival > 0 Then
            ' ival becomes the position of the "=" itself, so Right keeps only what follows it.
            ' For text "X/Kp=1.5" & vbCrLf with the key at 1, ival is 5, the tail is "1.5" &
            ' vbCrLf, and Left cuts it at the CR to "1.5".
            ival = ival + Len(sFilter) - 1
            sIniStr = Microsoft.VisualBasic.Right(sIniStr, Len(sIniStr) - ival)
            ival = InStr(sIniStr, vbCr)
            ' A CR right after "=" (empty value) or no CR at all both give 0.
            If ival > 1 Then
                sIniStr = Microsoft.VisualBasic.Left(sIniStr, ival - 1)
                If IsNumeric(sIniStr) Then
                    sValue = sIniStr
                    Return CSng(sValue)
                Else
                    Return 0.0
                End If
            Else
                Return 0.0
            End If
        Else
            Return 0.0
        End If
    End Function

    ''' <summary>
    ''' Writes the string as two bytes per character, the Asc code in the low byte and zero in the
    ''' high byte, then adds a two-byte zero terminator, the form the Ewf volume-open call receives.
    ''' </summary>
    Public Sub BuildUnicodeArray(ByVal Str As String, ByRef OutArray() As Byte)
        Dim i As Integer
        Dim iMax As Integer

        ' The array needs an upper bound of at least 2*len+1; "\\.\C:" has 6 characters, so it
        ' needs 13, and the 41-byte arrays the callers pass fit.
        iMax = Len(Str)

        ' Bounds checking.
        If UBound(OutArray) < (iMax * 2) + 1 Then
            MsgBox("Cannot fit string in buffer")
            Exit Sub
        End If

        For i = 0 To iMax - 1
            OutArray(i * 2) = Asc(Mid(Str, i + 1, 1))
            OutArray(i * 2 + 1) = 0
        Next
        ' Terminate the string with double-null.
        OutArray(iMax * 2) = 0
        OutArray(iMax * 2 + 1) = 0
    End Sub

    ''' <summary>
    ''' Startup check: sets the screen saver, fixes the touch screen port key and the daylight-time
    ''' setting, then opens C: through the Ewf manager. Any registry change is committed and
    ''' followed by a reboot; otherwise protection is either confirmed, leading on to the
    ''' calibration check, or re-enabled with a reboot.
    ''' </summary>
    Public Sub CheckEWFStatus()

        Dim hFVDevice As Integer
        Dim VolConfig As Integer
        Dim VolStatus As IntPtr
        Dim k As Boolean
        Dim EwfInt(4) As Integer
        Dim vol(40) As Byte
        Dim strVolume As String
        Dim sFilter As String

        Dim bMod As Boolean
        bMod = False
        Try
            ' Screen saver timeout of 900 seconds, then screen saver turned on.
            k = SystemParametersInfo(SPI_SCREENSAVETIMEOUT, 900, 0, 3)
            k = SystemParametersInfo(SPI_SCREENSAVEACTIVE, 1, 0, 3)
            sFilter = "SYSTEM\\CurrentControlSet\\Services\\EloTouchScreen\\LegacyPorts\\COM4"
            Dim TSKey As Microsoft.Win32.RegistryKey
            TSKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(sFilter, True)
            ' Unit type 2 must not have the COM4 legacy-port key; every other type must have it,
            ' with FriendlyName set. Only an actual change sets bMod.
            If GetCurrentUnitType() = 2 Then
                If Not (TSKey Is Nothing) Then
                    Microsoft.Win32.Registry.LocalMachine.DeleteSubKey(sFilter)
                    bMod = True
                End If
            Else
                If TSKey Is Nothing Then
                    TSKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(sFilter)
                    TSKey.SetValue("FriendlyName", "COM4")
                    bMod = True
                End If
            End If

            ' Automatic daylight-saving adjustment is forced off; a missing value reads as 0 and
            ' is therefore rewritten as 1.
            sFilter = "SYSTEM\\CurrentControlSet\\Control\\TimeZoneInformation"
            Dim TZKey As Microsoft.Win32.RegistryKey
            TZKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(sFilter, True)
            Dim DisAutoTZ As Long
            If Not (TZKey Is Nothing) Then
                DisAutoTZ = CLng(TZKey.GetValue("DisableAutoDaylightTimeSet", 0))
                If DisAutoTZ <> 1 Then
                    TZKey.SetValue("DisableAutoDaylightTimeSet", 1)
                    bMod = True
                End If
            End If

            ' Keys are flushed only when something was written, and closed in every case before
            ' the Ewf work.
            If bMod Then
                If Not (TSKey Is Nothing) Then TSKey.Flush()
                If Not (TZKey Is Nothing) Then TZKey.Flush()
            End If
            If Not (TSKey Is Nothing) Then TSKey.Close()
            If Not (TZKey Is Nothing) Then TZKey.Close()


            strVolume = "\\.\C:"
            BuildUnicodeArray(strVolume, vol)
            hFVDevice = EwfMgrOpenProtected(vol)
            Dim msgChapStarFail As frmMsgTimeout
            If hFVDevice = -1 Then
                msgChapStarFail = New frmMsgTimeout
                msgChapStarFail.Message = "EwfMgrOpenProtected failed - make sure volume exists."
                msgChapStarFail.ShowDialog()
                msgChapStarFail = Nothing
                Exit Sub
            End If
            ' The config comes back as an unmanaged pointer; zero means the call gave nothing and
            ' the device handle is closed.
            VolStatus = EwfMgrGetProtectedVolumeConfig(hFVDevice)

            If VolStatus.ToInt32 = 0 Then
                msgChapStarFail = New frmMsgTimeout
                msgChapStarFail.Message = "EwfGetProtectedVolumeConfig returned a null pointer."
                msgChapStarFail.ShowDialog()
                msgChapStarFail = Nothing
                k = EwfMgrClose(hFVDevice)
                Exit Sub
            End If

            ' Two 32-bit integers are copied out before the buffer is freed; only the second is
            ' used, as the volume state.
            System.Runtime.InteropServices.Marshal.Copy(VolStatus, EwfInt, 0, 2)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(VolStatus)
            VolConfig = EwfInt(1)
            ' Registry edits reach disk only if committed through Ewf before the reboot, so this
            ' path skips the other checks.
            If bMod Then
                k = EwfMgrCommit(hFVDevice)
                RebootComputer()
                Exit Sub
            End If
            ' State 0 is the enabled branch: the stale disabled marker is removed and touch screen
            ' calibration is checked; a new calibration triggers its own reboot.
            If VolConfig = 0 Then
                If System.IO.File.Exists("D:\Active\EwfDisabled.txt") Then
                    System.IO.File.Delete("D:\Active\EwfDisabled.txt")
                End If
                k = EwfMgrClose(hFVDevice)
                k = CheckTSCalibration()
                If k Then
                    MsgBox("The system will re-boot to commit the TouchScreen calibration changes.")
                    RebootComputer()
                    Exit Sub
                End If
            Else    ' EWF is disabled
                Dim msgEWFFail As frmMsgTimeout
                Dim frmWaitData As frmMsgTimeout
                ' The marker surviving a reboot means an earlier enable attempt did not take
                ' effect, so the routine reports it instead of rebooting again, which stops a
                ' reboot loop.
                If System.IO.File.Exists("D:\Active\EwfDisabled.txt") Then
                    msgEWFFail = New frmMsgTimeout
                    msgEWFFail.Message = "Ewf Enable did not work. - Contact QUAVOVEX"
                    msgEWFFail.ShowDialog()
                    msgEWFFail = Nothing
                    k = EwfMgrClose(hFVDevice)

                    Exit Sub
                End If
                Dim sw As System.IO.StreamWriter
                ' The marker is written before enabling so that the next start can tell whether
                ' the enable worked.
                sw = System.IO.File.CreateText("D:\Active\EwfDisabled.txt")
                sw.Write("Ewf found disabled.")
                sw.Close()
                k = EwfMgrEnable(hFVDevice)
                If Not k Then
                    frmWaitData = New frmMsgTimeout
                    frmWaitData.Message = "EwfMgrEnable Returned False"
                    frmWaitData.ShowDialog()
                    frmWaitData = Nothing
                    k = EwfMgrClose(hFVDevice)
                Else
                    k = EwfMgrClose(hFVDevice)
                    frmWaitData = New frmMsgTimeout
                    frmWaitData.Message = "Ewf was found disabled - The system will re-boot to enable it."
                    frmWaitData.ShowDialog()
                    frmWaitData = Nothing
                    RebootComputer()
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            MsgBox("Get EWF Status Error: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the touch screen calibration once: it returns False if TSCalDone.txt already exists or
    ''' on error, and True after calibrating, committing C: through Ewf and writing the marker.
    ''' CheckEWFStatus reboots on True.
    ''' </summary>
    Public Function CheckTSCalibration() As Boolean

        Try
            If System.IO.File.Exists("D:\Active\TSCalDone.txt") Then
                CheckTSCalibration = False
                Exit Function
            End If
        Catch ex As Exception
            MsgBox("CheckTS Error: " & ex.ToString)
            CheckTSCalibration = False
            Exit Function
        End Try

        Try
            Dim k As Boolean
            Dim strVolume As String
            Dim hFVDevice As Integer
            Dim msgCalTS As frmCalWait
            Dim vol() As Byte

            Dim TSKey As Microsoft.Win32.RegistryKey
            ' The screen saver is set for the current user and again for the default profile, both
            ' as strings.
            TSKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Control Panel\\Desktop", True)
            TSKey.SetValue("ScreenSaveTimeOut", "900")
            TSKey.SetValue("ScreenSaveActive", "1")

            TSKey = Microsoft.Win32.Registry.Users.OpenSubKey(".DEFAULT\\Control Panel\\DeskTop", True)
            TSKey.SetValue("ScreenSaveTimeOut", "900")
            TSKey.SetValue("ScreenSaveActive", "1")
            msgCalTS = New frmCalWait
            msgCalTS.ShowDialog()
            ' The calibration tool depends on which touch controller is attached over USB.
            If IsUSBDevicePresent("TouchKit") Then
                Try
                    ' Shell with Wait set to True blocks until the tool exits, so the steps below
                    ' run after calibration is finished.
                    Shell("C:\Windows\System32\xAuto4PtsCal.exe", AppWinStyle.NormalFocus, True)
                Catch ex As Exception
                    MsgBox("Error in TouchKit Cal: " & ex.ToString)
                End Try
            Else
                Try
                    Shell("C:\Program Files\EloTouchSystems\EloVa.exe", AppWinStyle.NormalFocus, True)
                    ' The user may run the second tool a second time; the default button is No.
                    Dim liResult As Integer = MsgBox(Globals.RM.Rs("CALTS"), MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "Aux TouchScreen")
                    If liResult = MsgBoxResult.Yes Then
                        Shell("C:\Program Files\EloTouchSystems\EloVa.exe", AppWinStyle.NormalFocus, True)
                    End If
                Catch ex As Exception
                    MsgBox("Error in ELO Cal: " & ex.ToString)
                End Try
            End If

            ReDim vol(40)
            strVolume = "\\.\C:"
            BuildUnicodeArray(strVolume, vol)
            hFVDevice = EwfMgrOpenProtected(vol)
            ' Returning here leaves the function result at its default of False, so no reboot
            ' follows.
            If hFVDevice = -1 Then
                MsgBox("EwfMgrOpenProtected failed - make sure volume exists.")
                Exit Function
            End If

            ' Committing keeps the calibration written by the tool after the reboot, and the
            ' marker stops this routine from running again.
            k = EwfMgrCommit(hFVDevice)
            k = EwfMgrClose(hFVDevice)
            Dim sw As System.IO.StreamWriter
            sw = System.IO.File.CreateText("D:\Active\TSCalDone.txt")
            sw.Write("TouchScreen has been calibrated.")
            sw.Close()

            CheckTSCalibration = True
        Catch ex As Exception
            MsgBox("Error in ELO Cal: " & ex.ToString)
            CheckTSCalibration = False
        End Try

    End Function

    ''' <summary>
    ''' Rewrites D:\Active\CONTROL&lt;unit&gt;.CFG in the template's line order: template keys found
    ''' at the expected place keep their active values, missing or misplaced ones get the template
    ''' line, and active keys the template lacks are dropped. E.g. template [A], x=1, y=2 with
    ''' active [A], x=5, z=9, y=7 gives [A], x=5, y=7.
    ''' </summary>
    Public Sub ValidateConfigFile(ByVal iUnit As Integer)
        Dim sAct As String
        Dim sFile As String
        Dim sDef As String
        Dim fAct As System.IO.StreamReader
        Dim fDef As System.IO.StreamReader
        Dim fWrite As System.IO.StreamWriter
        Dim sBufDef As String
        Dim sBufAct As String
        Dim sRet As String
        Dim iEqPos As Integer
        Dim bValidCfg As Boolean
        Dim sDefText As String

        bValidCfg = True

        sFile = "CONTROL" & CStr(iUnit) & ".CFG"
        sAct = "D:\Active\" & sFile
        sDef = gsDefFile
        ' The leading line feed lets the first template line be matched by the same vbLf & "key="
        ' search as every other line.
        sDefText = vbLf & System.IO.File.ReadAllText(sDef)

        fAct = New System.IO.StreamReader(sAct)
        fDef = New System.IO.StreamReader(sDef)

        sRet = ""
        sBufDef = fDef.ReadLine
        sBufAct = fAct.ReadLine
        ' Processing stops at the first blank template line or at the end of the template;
        ' anything after it is not carried into the output.
        Do While sBufDef <> ""
            ' ReadLine returns Nothing at end of file, which equals "" here, so once the active
            ' file runs out the remaining template lines are copied.
            If sBufAct = "" Then
                sRet = sRet & sBufDef & vbCrLf
                bValidCfg = False
                GoTo SkipItem
            End If
            ' An active key that the default template does not have at all is dropped.
            Do While InStr(sBufAct, "=") > 0 AndAlso InStr(sDefText, vbLf & Microsoft.VisualBasic.Left(sBufAct, InStr(sBufAct, "="))) = 0
                ' Skips active lines whose "key=" prefix appears nowhere at the start of a
                ' template line.
                sBufAct = fAct.ReadLine()
                bValidCfg = False
            Loop
            iEqPos = InStr(sBufDef, "=")
            If iEqPos = 0 Then
                'This line in the default file does not contain an '=' sign, must be a section name
                iEqPos = InStr(sBufDef, "]")
                ' A template line without "]" past its first character adds nothing to the output.
                If iEqPos > 1 Then
                    If StrComp(Microsoft.VisualBasic.Left(sBufDef, iEqPos), Microsoft.VisualBasic.Left(sBufAct, iEqPos)) = 0 Then
                        'both old and new files have a section where expected.
                        'Or, if a file is found with no sections at all.(may happen with a corrupt USB drive)
                        sRet = sRet & sBufAct & vbCrLf
                        ' The active line moves on only when it matched; on a mismatch it stays to
                        ' be compared with the next template line.
                        sBufAct = fAct.ReadLine()
                    Else
                        'at least one file is missing a section where expected
                        sRet = sRet & sBufDef & vbCrLf
                        bValidCfg = False
                    End If
                End If
            Else
                'This line in the default file contains an '=' sign, must be a config item
                If StrComp(Microsoft.VisualBasic.Left(sBufDef, iEqPos), Microsoft.VisualBasic.Left(sBufAct, iEqPos)) = 0 Then
                    'found, get next line
                    sRet = sRet & sBufAct & vbCrLf
                    ' Keys are compared including the "=", so "Gain" does not match "GainHi=".
                    sBufAct = fAct.ReadLine()
                Else
                    'invalid or missing
                    sRet = sRet & sBufDef & vbCrLf
                    bValidCfg = False
                End If
            End If
SkipItem:
            sBufDef = fDef.ReadLine
        Loop

        fAct.Close()
        fDef.Close()

        DeleteFile(sAct)
        ' The file is deleted and rewritten from the merged text, even when nothing changed.
        fWrite = New System.IO.StreamWriter(sAct)
        fWrite.Write(sRet)
        fWrite.Flush()
        fWrite.Close()

        ' MsgFlag limits the warning to one showing across all units.
        If Not bValidCfg And Not MsgFlag Then
            MsgBox("Portions of the config file were not valid and may have been replaced by defaults.", _
                MsgBoxStyle.Information, "Configuration Validation")
            MsgFlag = True
        End If

    End Sub

    ''' <summary>
    ''' Every Agit, pH, DO and RedOx loop in Cascade mode across units 0-2 and loop slots 0-31 is
    ''' switched to Norm; other loop types and modes are left alone.
    ''' </summary>
    Public Sub SetNormalMode()
        Dim i As Integer
        Dim j As Integer
        Dim ltype As LpType

        For i = 0 To 2
            For j = 0 To 31
                ltype = goLoops(i, j).LoopType
                If ltype = LpType.Agit Or ltype = LpType.pH Or ltype = LpType.DO Or ltype = LpType.RedOx Then
                    If goLoops(i, j).ControlMode = ContMode.Cascade Then
                        Call ChangeControlMode(i, j, ContMode.Norm)
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Returns the first non-negative UnitType among UnitIni(0) to UnitIni(3), or -1 when none is
    ''' set.
    ''' </summary>
    Public Function GetCurrentUnitType() As Integer
        If (UnitIni(0).UnitType >= 0) Then
            Return UnitIni(0).UnitType
        ElseIf (UnitIni(1).UnitType >= 0) Then
            Return UnitIni(1).UnitType
        ElseIf (UnitIni(2).UnitType >= 0) Then
            Return UnitIni(2).UnitType
        ElseIf (UnitIni(3).UnitType >= 0) Then
            Return UnitIni(3).UnitType
        Else
            Return -1
        End If
    End Function

    Public Function GetCalibrationItem(ByVal Unit As Integer, ByVal Section As String, ByVal Item As String) As String
        'Retreive a value for Item under Section from the backup calibration table for the specified Unit
        Dim ipos As Integer
        Dim sItem As String
        Dim sSection As String
        Dim sVal As String

        Dim sFile As String
        sFile = "D:\Active\CalibrationBackup" & CStr(Unit) & ".dat"

        If Not System.IO.File.Exists(sFile) Then
            GetCalibrationItem = ""
            Exit Function
        End If

        sSection = ReadTextFile(sFile)

        'Find the section of the ini file
        sItem = "[" & Section & "]"
        ipos = InStr(sSection, sItem)
        If ipos = 0 Then
            GetCalibrationItem = ""
            Exit Function
        End If

        ' Skips the section header and the two-character CRLF after it; if nothing follows, the
        ' item is treated as absent.
        ipos = Len(sSection) - (ipos + Len(sItem) + 2)
        If ipos > 0 Then
            ' Extract the section
            sItem = Mid(sSection, InStr(sSection, sItem) + Len(sItem) + 2, ipos)
        Else
            GetCalibrationItem = ""
            Exit Function
        End If

        ' Get rid of everything after next section marker:
        ipos = InStr(sItem, "[")
        ' The item text is cut at the next "[", so only the requested section is searched.
        If ipos = 1 Then
            ' Section is empty:
            GetCalibrationItem = ""
            Exit Function
        ElseIf ipos > 1 Then
            sItem = Microsoft.VisualBasic.Left(sItem, ipos - 1)
        End If

        ' GetString signals absence with "No match", which becomes "" here, as a missing file,
        ' section or item does.
        sVal = GetString(sItem, Item)
        If StrComp(sVal, "No match") <> 0 Then
            ' Found it:
            GetCalibrationItem = sVal
        Else
            GetCalibrationItem = ""
        End If
    End Function

    ''' <summary>
    ''' Sets Item=NewValue in [Section] of the unit's CalibrationBackup file, creating the file, the
    ''' section or the item as needed, and rewrites the whole file. Existing lines are replaced in
    ''' place; new items go at the end of their section.
    ''' </summary>
    Public Sub SaveCalibrationValue(ByVal Unit As Integer, ByVal Section As String, ByVal Item As String, ByVal NewValue As String)
        Dim FilePath As String
        Dim StrItem As String
        Dim StrCal As String
        Dim StrBuf As String
        Dim iSectPos As Integer
        Dim iItmPos As Integer
        Dim iNextPos As Integer
        Dim StrRet As String
        Dim StrPre As String
        Dim StrPost As String
        Dim StrLine As String
        Dim StrHead As String
        Dim StrName As String
        Dim StrSect As String

        Try
            StrItem = ""
            iSectPos = 0
            StrRet = ""
            iItmPos = 0
            StrHead = ""
            StrName = ""
            StrSect = ""
            StrPre = ""
            StrPost = ""
            StrLine = ""
            FilePath = ""
            StrCal = ""
            StrBuf = ""

            ' get the path to the calibration config file
            FilePath = "D:\Active\CalibrationBackup" & CStr(Unit) & ".dat"

            ' Make sure the file exists
            If Not System.IO.File.Exists(FilePath) Then
                Dim sw As System.IO.StreamWriter
                sw = System.IO.File.CreateText(FilePath)
                sw.Close()
            End If

            ' Read entire file into memory
            StrCal = ReadTextFile(FilePath)

            ' Find section
            StrHead = "[" & Section & "]"
            iSectPos = InStr(StrCal, StrHead)

            If iSectPos = 0 Then
                ' Section doesn't exist, create it:
                StrCal = StrCal & vbCrLf & StrHead & vbCrLf
                ' The start points past the end, so the "[" search returns 0 and the last-section
                ' branch appends the item after the new header.
                iSectPos = Len(StrCal) + 1
            Else
                ' If found, jump ahead past it:
                iSectPos = iSectPos + Len(StrHead) + 2
            End If

            ' Find next section:
            iNextPos = InStr(iSectPos, StrCal, "[")

            ' An empty section: the item is inserted directly before the next header.
            If iNextPos = iSectPos Then
                ' No items in this section; build new section string and prepend it:
                StrPre = Microsoft.VisualBasic.Left(StrCal, iNextPos - 1)
                StrPost = Microsoft.VisualBasic.Right(StrCal, Len(StrCal) - iNextPos + 1)
            ElseIf iNextPos = 0 Then
                ' We are in the last section:
                StrName = Item & "="
                ' In the last section any later "Item=" counts; if none, the item is appended to
                ' the end of the text.
                iItmPos = InStr(iSectPos, StrCal, StrName)
                If iItmPos = 0 Then
                    ' Item doesn't exist, create it:
                    StrPre = StrCal
                    StrPost = ""
                Else
                    ' Item exists; build new section string:
                    StrPre = Microsoft.VisualBasic.Left(StrCal, iItmPos - 1)
                    ' Get end of line:
                    iItmPos = InStr(iItmPos, StrCal, vbCrLf)
                    ' The CRLF that ends the old line is dropped from StrPost because StrItem
                    ' carries its own.
                    If iItmPos = 0 Then
                        ' Last line
                        StrPost = ""
                    ElseIf iItmPos < Len(StrCal) - 1 Then
                        StrPost = Microsoft.VisualBasic.Right(StrCal, Len(StrCal) - iItmPos - 1)
                    End If
                End If
            Else
                ' Middle of string
                StrName = Item & "="
                iItmPos = InStr(iSectPos, StrCal, StrName)
                ' A match at or beyond the next header belongs to another section, so the item is
                ' inserted before that header.
                If iItmPos = 0 Or iItmPos >= iNextPos Then
                    ' Item doesn't exist, create it:
                    StrPre = Microsoft.VisualBasic.Left(StrCal, iNextPos - 1)
                    StrPost = Microsoft.VisualBasic.Right(StrCal, Len(StrCal) - iNextPos + 1)
                Else
                    StrPre = Microsoft.VisualBasic.Left(StrCal, iItmPos - 1)
                    ' Get end of line:
                    iItmPos = InStr(iItmPos, StrCal, vbCrLf)

                    If iItmPos = 0 Then
                        ' Last line
                        StrPost = ""
                    ElseIf iItmPos < Len(StrCal) - 1 Then
                        ' For "[C]" & vbCrLf & "A=1" & vbCrLf & "[D]" & vbCrLf (15 chars) the
                        ' section starts at 6, the next "[" is at 11, "A=" is at 6, its CRLF at 9,
                        ' so StrPre is "[C]" & vbCrLf and StrPost is the last 5 characters, "[D]"
                        ' & vbCrLf.
                        StrPost = Microsoft.VisualBasic.Right(StrCal, Len(StrCal) - iItmPos - 1)
                    End If
                End If
            End If

            ' Replace value:
            StrItem = Item & "=" & NewValue & vbCrLf

            StrRet = StrPre & StrItem & StrPost

            WriteTextFile(FilePath, StrRet, True)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-SaveINIValue")
            ' Errors are shown and, when an event logger exists, also written to all logs.
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ltError, _
                B310CTRL.clsQUAVOVEXEventLogger.LogTargets.AllLogs, ex.Message & ex.StackTrace)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Copies the Offset, ZeroStd and CalGain settings of the overall TMFC and TMFC 1-4 from the
    ''' unit's CONTROL file into the CONTROLLER backup section, plus DOAgitCascLinearity.
    ''' </summary>
    Private Sub CopyTMFCCalToBackup(ByVal Unit As Integer)
        'TMFC Calibration:
        Dim TMFCConfFile As String
        Dim TMFCStr As String
        Dim i As Integer
        Dim TMFC As String
        Dim TStr As String

        TMFCConfFile = "CONTROL" & CStr(Unit) & ".CFG"
        TMFCStr = LoadIniFile("D:\Active\" & TMFCConfFile)

        For i = 0 To 4
            ' Index 0 stands for the "Ovl" key name, e.g. TMFCOvlOffset; 1 to 4 give TMFC1Offset
            ' and so on.
            If i = 0 Then TMFC = "Ovl" Else TMFC = CStr(i)

            TStr = GetString(TMFCStr, "TMFC" & TMFC & "Offset")
            SaveCalibrationValue(Unit, "CONTROLLER", "TMFC" & TMFC & "Offset", TStr)

            TStr = GetString(TMFCStr, "TMFC" & TMFC & "ZeroStd")
            SaveCalibrationValue(Unit, "CONTROLLER", "TMFC" & TMFC & "ZeroStd", TStr)

            TStr = GetString(TMFCStr, "TMFC" & TMFC & "CalGain")
            SaveCalibrationValue(Unit, "CONTROLLER", "TMFC" & TMFC & "CalGain", TStr)
        Next
        ' Make sure we've got one here:
        TStr = GetString(TMFCStr, "DOAgitCascLinearity")
        If Not IsNumeric(TStr) Then
            ' This setting corrects for non-linearity in DO loop after transition from DO to Agit
            ' control (during cascade). A good default value is 50% of the difference between agit
            ' speed and DO level (using a linear correlation between them). With this setting at zero
            ' there is a large, discontinuous drop in DO when agit first responds. This constant
            ' may need to be adjusted on a unit-by-unit basis after observing how things work out.
            TStr = "0.5"
            ' A non-numeric or missing value is replaced with 0.5 in the active config too, so
            ' both files hold the same value.
            SaveControlIniValue(Unit, "DOAgitCascLinearity", TStr)
        End If

        SaveCalibrationValue(Unit, "CONTROLLER", "DOAgitCascLinearity", TStr)
    End Sub

    ''' <summary>
    ''' Copies seven unit-level settings (the module flags, vessel size and control mode) from
    ''' CONTROL&lt;unit&gt;.CFG into the CONTROLLER backup section.
    ''' </summary>
    Public Sub CopyBF115ToBackup(ByVal Unit As Integer)
        Dim sFile As String
        Dim strTmp As String
        Dim sTmp As String

        sFile = "CONTROL" & CStr(Unit) & ".CFG"
        strTmp = LoadIniFile("D:\Active\" & sFile)

        sTmp = GetString(strTmp, "pHDOModule")
        SaveCalibrationValue(Unit, "CONTROLLER", "pHDOModule", sTmp)

        sTmp = GetString(strTmp, "GasMixModule")
        SaveCalibrationValue(Unit, "CONTROLLER", "GasMixModule", sTmp)

        sTmp = GetString(strTmp, "TMFCModule")
        SaveCalibrationValue(Unit, "CONTROLLER", "TMFCModule", sTmp)

        sTmp = GetString(strTmp, "FoamModule")
        SaveCalibrationValue(Unit, "CONTROLLER", "FoamModule", sTmp)

        sTmp = GetString(strTmp, "PumpsModule")
        SaveCalibrationValue(Unit, "CONTROLLER", "PumpsModule", sTmp)

        sTmp = GetString(strTmp, "VesselSize")
        SaveCalibrationValue(Unit, "CONTROLLER", "VesselSize", sTmp)

        sTmp = GetString(strTmp, "ControlMode")
        SaveCalibrationValue(Unit, "CONTROLLER", "ControlMode", sTmp)

    End Sub

    ''' <summary>
    ''' Backs up the six calibration fields of any loop in slots 0-15 whose name is exactly "Agit",
    ''' in a section named after the loop.
    ''' </summary>
    Private Sub CopyAgitCalToBackup(ByVal Unit As Integer)
        Dim i As Integer
        Dim Lp As String
        Dim sCal As String

        For i = 0 To 15
            Lp = GetDBValue(Unit, i, "Loopname")
            If StrComp(Lp, "Agit") = 0 Then
                'Get & save the Flow info first
                sCal = GetDBValue(Unit, i, "CalFlowRate")
                SaveCalibrationValue(Unit, Lp, "CalFlowRate", sCal)

                sCal = GetDBValue(Unit, i, "CalSpanGain")
                SaveCalibrationValue(Unit, Lp, "CalSpanGain", sCal)

                sCal = GetDBValue(Unit, i, "InputOffset")
                SaveCalibrationValue(Unit, Lp, "InputOffset", sCal)

                sCal = GetDBValue(Unit, i, "OnModeScale")
                SaveCalibrationValue(Unit, Lp, "OnModeScale", sCal)

                sCal = GetDBValue(Unit, i, "Sensitivity")
                SaveCalibrationValue(Unit, Lp, "Sensitivity", sCal)

                sCal = GetDBValue(Unit, i, "ZeroStandard")
                SaveCalibrationValue(Unit, Lp, "ZeroStandard", sCal)

            End If
        Next
    End Sub

    ''' <summary>
    ''' Backs up the same six calibration fields for every loop in slots 0-15 whose name is not
    ''' "NONE" in any letter case; each loop gets its own section named after it, so two loops with
    ''' one name write to the same section.
    ''' </summary>
    Private Sub CopyLoopCalToBackup(ByVal Unit As Integer)
        Dim sDB As String
        Dim i As Integer
        Dim Lp As String

        For i = 0 To 15
            Lp = GetDBValue(Unit, i, "Loopname")

            If StrComp(UCase(Lp), "NONE") <> 0 Then
                'Get & save the Flow info first
                sDB = GetDBValue(Unit, i, "CalFlowRate")
                SaveCalibrationValue(Unit, Lp, "CalFlowRate", sDB)

                sDB = GetDBValue(Unit, i, "CalSpanGain")
                SaveCalibrationValue(Unit, Lp, "CalSpanGain", sDB)

                sDB = GetDBValue(Unit, i, "InputOffset")
                SaveCalibrationValue(Unit, Lp, "InputOffset", sDB)

                sDB = GetDBValue(Unit, i, "OnModeScale")
                SaveCalibrationValue(Unit, Lp, "OnModeScale", sDB)

                sDB = GetDBValue(Unit, i, "Sensitivity")
                SaveCalibrationValue(Unit, Lp, "Sensitivity", sDB)

                sDB = GetDBValue(Unit, i, "ZeroStandard")
                SaveCalibrationValue(Unit, Lp, "ZeroStandard", sDB)

            End If
        Next
    End Sub

End Module
