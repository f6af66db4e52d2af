Imports DORVONIA.Globals
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Partial Module Module1

    ''' <summary>
    ''' Fills a gas-flow loop's limits from one full-scale value in SLPM. A scale of 5 or less gets
    ''' two decimal places, larger scales one. For example, Scale 10 gives one decimal place, a
    ''' calibration flow rate of 10/60 ≈ 0.1667, a filter band of 0.15 and a scale of 10 for every
    ''' high and deviation limit. The filter gain is always 0.25.
    ''' </summary>
    Private Sub SetGasFloParams(ByRef LpCfg As clsLoopConfig, ByVal Scale As Single)

        With LpCfg
            If Scale <= 5 Then
                .DecimalPlaces = 2
            Else
                .DecimalPlaces = 1
            End If
            .Units = "SLPM"
            .OnModeScale = Scale
            .SetpointHighLimit = Scale
            .CascadeHighLimit = Scale
            .DisplayHighLimit = Scale
            .TrendHigh = Scale
            .CalFlowRate = Scale / 60.0F
            .FilterBand = 0.015 * Scale
            .FilterGain = 0.25
            .ABSHigh = Scale
            .DEVHigh = Scale
            .DEVLow = Scale
        End With

    End Sub

    ''' <summary>
    ''' Resets a loop step by step: it deactivates the loop, unassigns both outputs (index 1, then
    ''' 0) and the input with 255, and zeroes the input and output types. Only then does it set the
    ''' loop type to -1. Only the final call gets the caller's Flush flag; every earlier call passes
    ''' False.
    ''' </summary>
    Public Sub RemoveLoop(ByVal iUnit As Int32, ByVal iLoop As Int32, ByVal Flush As Boolean)

        ChangeLoopActive(iUnit, iLoop, 0, False)
        ChangeLoopOutputAssignment(iUnit, iLoop, 1, 255, 0, 0, False)
        ChangeLoopOutputAssignment(iUnit, iLoop, 0, 255, 0, 0, False)
        ChangeLoopInputAssignment(iUnit, iLoop, 255, 0, 0, False)
        ChangeLoopInputType(iUnit, iLoop, 0, False)
        ChangeLoopOutputType(iUnit, iLoop, 0, 0, False)
        ChangeLoopOutputType(iUnit, iLoop, 1, 0, False)
        ChangeLoopType(iUnit, iLoop, -1, Flush)

    End Sub

    Public Sub RebootComputer()
        Dim CP As Int32
        CP = GetCurrentProcess()
        Dim OTP As Int32
        Dim tkp As TOKEN_PRIVILEGES
        Dim tkp_luid As LUID
        Dim retVal As Boolean

        ' The token needs both query and adjust rights so that AdjustTokenPrivileges below can
        ' enable the shutdown privilege for this process.
        retVal = OpenProcessToken(CP, TOKEN_QUERY + TOKEN_ADJUST_PRIVILEGES, OTP)
        If Not retVal Then
            MsgBox("OpenProcessToken failed.")
            retVal = CloseHandle(CP)
            Exit Sub
        End If

        ' An empty system name looks the privilege up on the local machine; the LUID found here is
        ' the one enabled in the single-entry privilege list below.
        retVal = LookupPrivilegeValue("", "SeShutdownPrivilege", tkp_luid)
        If Not retVal Then
            MsgBox("LookupPrivilege failed.")
            retVal = CloseHandle(OTP)
            retVal = CloseHandle(CP)
            Exit Sub
        End If

        tkp.PrivilegeCount = 1
        tkp.theLuid = tkp_luid
        tkp.Attributes = 2

        ' Each failure in this sequence shows a message and returns before ExitWindowsEx, so the
        ' unit never reboots with a half-adjusted token.
        retVal = AdjustTokenPrivileges(OTP, 0, tkp, Nothing, Nothing, Nothing)
        If Not retVal Then
            MsgBox("Adjust Privileges failed.")
            retVal = CloseHandle(OTP)
            retVal = CloseHandle(CP)
            Exit Sub
        End If

        ' On success Windows starts the restart; callers such as CheckEWFStatus return right after
        ' this call.
        retVal = ExitWindowsEx(6, 0)
        If Not retVal Then
            MsgBox("Reboot failed")
        End If
    End Sub

    ''' <summary>
    ''' Forces data cached by the OS for an existing file out to the physical disk. FileMode.Open
    ''' throws if the file is missing; that error and any other are shown in a message box rather
    ''' than raised to the caller.
    ''' </summary>
    Public Sub FlushFileToDisk(ByVal sPath As String)
        Dim Fs As FileStream
        Dim retVal As Boolean

        Try
            Fs = New FileStream(sPath, FileMode.Open)
            If Not Fs Is Nothing Then
                retVal = FlushFileBuffers(Fs.Handle.ToInt32)
                If retVal = 0 Then
                    MsgBox("Flush To Disk failed")
                End If
                Fs.Close()
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Builds a slash-separated key from the unit type, the mode, the vessel size and the loop
    ''' type, then returns the number after "=" on the matching line of the definitions file. It
    ''' returns 0 when the key is absent, the value is empty, the value is not numeric, or no
    ''' carriage return ends the value.
    ''' </summary>
    Public Function GetDefGain(ByVal UnitType As Int32, _
                               ByVal FermMode As Boolean, _
                               ByVal LoopType As Int32, _
                               ByVal VesselSize As Int32, _
                               ByVal Gain As String) As Single
        Dim pos As Int32
        Dim IniStr As String
        Dim SearchStr As String

        SearchStr = "UnitType" & UnitType & "/"
        If FermMode Then
            SearchStr &= "Ferm/"
        Else
            SearchStr &= "Cell/"
        End If
        ' The gain named NormConst is stored without a vessel segment, so its key is the same for
        ' all vessel sizes.
        If Gain <> "NormConst" Then
            SearchStr &= "Vessel" & VesselSize & "/"
        End If
        ' Only loop types 0, 1, 3, 4 and 14 add a segment; any other type goes straight from the
        ' vessel part to the gain name.
        If LoopType = 0 Then
            SearchStr &= "Temp/"
        ElseIf LoopType = 1 Then
            SearchStr &= "Agit/"
        ElseIf LoopType = 3 Then
            SearchStr &= "pH/"
        ElseIf LoopType = 4 Then
            SearchStr &= "DO/"
        ElseIf LoopType = 14 Then
            SearchStr &= "RedOx/"
        End If
        SearchStr &= Gain & "="

        'Start search in .ini file
        IniStr = LoadIniFile("C:\DORVONIA\Locked\DefGains.DEF")
        ' Example: for unit type 2, cell mode, vessel 3, pH and gain "P", the key is
        ' "UnitType2/Cell/Vessel3/pH/P=". InStr is 1-based, so pos points at the key's first
        ' character.
        pos = InStr(IniStr, SearchStr)
        If pos > 0 Then
            ' pos now indexes the "=" itself, so Right keeps only the text after it. For a line
            ' "…/P=1.5" followed by CR LF, IniStr then starts with "1.5".
            pos = pos + Len(SearchStr) - 1
            IniStr = Right(IniStr, Len(IniStr) - pos)
            ' Finds the carriage return that ends the value. pos = 1 means the value is empty, and
            ' no match means the value is the last text in the file; both return 0.
            pos = InStr(IniStr, Chr(Keys.Return))
            If pos > 1 Then
                IniStr = Left(IniStr, pos - 1)
                If IsNumeric(IniStr) Then
                    Return CSng(IniStr)
                Else
                    Return 0
                End If
            Else
                Return 0
            End If
        Else
            Return 0
        End If


    End Function
    ''' <summary>
    ''' Writes Str as UTF-16 little-endian bytes (the character code, then a zero high byte)
    ''' followed by a two-byte zero terminator, for the write-filter API. The buffer needs UBound of
    ''' at least 2×length+1. The 41-byte buffers used here fit up to 19 characters; "\\.\C:" (6
    ''' characters) uses bytes 0 through 13. A string that is too long leaves the array untouched
    ''' after a message.
    ''' </summary>
    Public Sub BuildUnicodeArray(ByVal Str As String, ByRef OutArray() As Byte)
        Dim i As Int32
        Dim StrLength As Int32

        StrLength = Len(Str)
        If UBound(OutArray) < (StrLength * 2 + 1) Then
            MsgBox("Cannot fit string in buffer")
            Exit Sub
        End If

        For i = 0 To StrLength - 1
            OutArray(i * 2) = Asc(Mid(Str, i + 1, 1))
            OutArray((i * 2) + 1) = 0
        Next
        OutArray(StrLength * 2) = 0
        OutArray((StrLength * 2) + 1) = 0

    End Sub


    ''' <summary>
    ''' Checks the GPIO driver and, when it is missing, installs it, commits the C: write-filter
    ''' overlay and reboots. On the one board type tested here, the old copy of the library is
    ''' removed from the application folder first; its attributes are reset to Normal so that a
    ''' read-only file can still be deleted, and any error is ignored.
    ''' </summary>
    Public Sub CheckSusiDriverStatus()
        Dim InstallNeeded As Boolean = False
        Dim Vol As Int32
        Dim ReturnCode As Int32 = 0
        Dim Msg As frmMsgTimeout
        Dim FirstBoot As Int32 = 0
        Dim Ewflevel As Int32 = 0
        Dim EwfClose As Boolean

        If gSBCType = "PCM-9562" Then
            Try
                If File.Exists("C:\DORVONIA\susi.dll") Then
                    File.SetAttributes("C:\DORVONIA\susi.dll", FileAttributes.Normal)
                    File.Delete("C:\DORVONIA\susi.dll")
                End If
            Catch ex As Exception

            End Try
        End If


        Try
            ' A True result from the init call ends the method at once. A False result, or an
            ' exception that leaves InstallNeeded False, leads to the installation below.
            InstallNeeded = SusiDllInit()
        Catch ex As Exception

        End Try

        If InstallNeeded Then Exit Sub

        Msg = New frmMsgTimeout()
        Msg.Message = "GPIO drivers are not installed - Click OK to install the drivers and reboot the system."
        Msg.ShowDialog()
        Msg.Dispose()
        Msg = Nothing

        If gSBCType = "PCM-9562" Then
            Dim sMsg As String = "SUSI GP IO drivers must be installed.  When installation is complete respond 'No' to the reboot option.  "
            sMsg &= "Touch OK to proceed."
            MsgBox(sMsg, , "Install SUSI Drivers")
            ' Shell is called with Wait = True, so the commit and reboot below only happen after
            ' the installer or batch file has exited.
            Shell("C:\Install\GPIOSetup.exe", AppWinStyle.NormalFocus, True)
        Else
            Shell("C:\SUSIDRVR\Install.bat", AppWinStyle.NormalFocus, True)
        End If

        Dim VolStr(40) As Byte
        Dim strType As String

        Try
            strType = "\\.\" & "C:"
            BuildUnicodeArray(strType, VolStr)
            ' A return of -1 means the protected volume could not be opened. The method then stops
            ' without committing or rebooting, so the newly installed files are not committed.
            Vol = EwfMgrOpenProtected(VolStr)
            If Vol = -1 Then
                MsgBox("EwfMgrOpenProtected failed - make sure volume exists.")
                Exit Sub
            End If
            ' The commit result is ignored; the volume is closed and the unit reboots either way.
            If EwfMgrCommit(Vol) = False Then
            End If
            EwfClose = EwfMgrClose(Vol)
            RebootComputer()
        Catch ex As Exception
            MsgBox("Error Susi Driver Installation " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the start-up checks in order: screen saver, touchscreen port key, daylight-saving flag,
    ''' display resolution and serial hub. It then reads the C: write-filter configuration. If any
    ''' setting changed, it commits the overlay and reboots so the change persists. Otherwise it
    ''' enables the filter when it is found off, using a marker file on D: so that a failed enable
    ''' is reported instead of repeated on every boot.
    ''' </summary>
    Public Sub CheckEWFStatus()
        Dim Counts(4) As Int32
        Dim p As IntPtr
        Dim Vol As Int32
        Dim VolStr(40) As Byte
        Dim FullPath As String
        Dim retval As Boolean
        Dim EwfClose As Boolean
        Dim EwfEnable As Boolean
        Dim HSCReg As RegistryKey
        Dim RegString As String
        Dim res As Int32
        Dim DevMode As DEVMODE
        Dim reglong As Long
        Dim RegChanged As Boolean = False
        Dim oReg As RegistryKey
        'The following code checks the EWF status of the system

        Try
            Try
                ' Sets a 900-second screen-saver timeout and turns the screen saver on, both
                ' written to the user profile and broadcast to running programs.
                retval = SystemParametersInfo(SPI_SCREENSAVETIMEOUT, 900, 0, SPIF_UPDATEINIFILE Or SPIF_SENDCHANGE)
                retval = SystemParametersInfo(SPI_SCREENSAVEACTIVE, 1, 0, SPIF_UPDATEINIFILE Or SPIF_SENDCHANGE)
            Catch ex As Exception
                MsgBox("CheckEWF:SystemParametersInfo error - " & ex.ToString)
            End Try

            'Check Unit Touchscreen driver and touchscreen COM port
            Try
                RegString = "SYSTEM\\CurrentControlSet\\Services\\EloTouchScreen\\LegacyPorts\\COM4"
                HSCReg = Registry.LocalMachine.OpenSubKey(RegString, True)
                ' Unit type 2 must not have the touchscreen's COM4 legacy-port key; every other
                ' unit type must have it, with FriendlyName COM4. Either correction marks the
                ' registry as changed.
                If GetCurrentUnitType() = 2 Then
                    If Not HSCReg Is Nothing Then
                        Registry.LocalMachine.DeleteSubKey(RegString)
                        RegChanged = True
                    End If
                Else
                    If HSCReg Is Nothing Then
                        HSCReg = Registry.LocalMachine.CreateSubKey(RegString)
                        HSCReg.SetValue("FriendlyName", "COM4")
                        RegChanged = True
                    End If
                End If
            Catch xx As Exception
                MsgBox("ELO registry key error - " & xx.ToString)
            End Try

            'Check DST registry value'
            Try
                RegString = "SYSTEM\\CurrentControlSet\\Control\\TimeZoneInformation"
                oReg = Registry.LocalMachine.OpenSubKey(RegString, True)
                If Not oReg Is Nothing Then
                    ' A missing value reads as 0, so it is written as 1 and counted as a change.
                    reglong = oReg.GetValue("DisableAutoDaylightTimeSet", 0)
                    If reglong <> 1 Then
                        oReg.SetValue("DisableAutoDaylightTimeSet", 1)
                        RegChanged = True
                    End If
                End If
                If RegChanged Then
                    If Not HSCReg Is Nothing Then HSCReg.Flush()
                    If Not oReg Is Nothing Then oReg.Flush()
                End If
            Catch ex As Exception
                MsgBox("TimeZoneInfo Regsitry key error - " & ex.ToString)
            End Try

            'Check Display Resolution on 9562 (for touchscreen)
            Try
                If gSBCType = "PCM-9562" Then
                    DevMode = New DEVMODE
                    DevMode.Size = 124
                    DevMode.DriverExtra = 0
                    res = EnumDisplaySettings(Nothing, ENUM_CURRENT_SETTINGS, DevMode)
                    If (Not res = 0) Then
                        ' On this board type the current mode must be exactly 800 x 600. Any other
                        ' width or height is changed to it and saved to the registry, which also
                        ' forces the commit and reboot below.
                        If Not DevMode.PelsWidth = 800 Or Not DevMode.PelsHeight = 600 Then
                            MsgBox("Currently " & DevMode.PelsWidth & " x " & DevMode.PelsHeight & ".")
                            DevMode.PelsHeight = 600
                            DevMode.PelsWidth = 800
                            MsgBox("Changing display resolution to 800 x 600.")
                            res = ChangeDisplaySettings(DevMode, CDS_UPDATEREGISTRY)
                            RegChanged = True
                        End If
                    End If
                End If
            Catch ex As Exception
                MsgBox("Set display resolution error - " & ex.ToString)
            End Try

            'Check EdgePort registry values and install EdgePort if necessary
            RegChanged = RegChanged Or CheckEdgePortInstall()

            'Check EdgePort configuration and remap EP7 so that ports 5-8 do not exist (only 1 hub should exist)
            RegChanged = RegChanged Or CheckEdgePortConfig()

            Try
                FullPath = "\\.\" & "C:"
                BuildUnicodeArray(FullPath, VolStr)
            Catch ex As Exception
                MsgBox("BuildUnicodeArray error - " & ex.ToString)
            End Try

            Try
                Vol = EwfMgrOpenProtected(VolStr)
            Catch ex As Exception
                MsgBox("EWFMgrOpen error - " & ex.ToString)
            End Try
            If Vol = -1 Then
                Dim Msg As frmMsgTimeout
                Msg = New frmMsgTimeout()
                Msg.Message = "EwfMgrOpenProtected failed - make sure volume exists."
                Msg.ShowDialog()
                Msg.Dispose()
                Msg = Nothing
                Exit Sub
            End If

            Try
                ' Returns a pointer to the volume's configuration. A zero pointer closes the
                ' volume and ends the checks.
                p = EwfMgrGetProtectedVolumeConfig(Vol)
            Catch ex As Exception
                MsgBox("EwfMgrGetProt error - " & ex.ToString)
            End Try

            Try
                If p.ToInt32 = 0 Then
                    Dim Msg As frmMsgTimeout
                    Msg = New frmMsgTimeout()
                    Msg.Message = "EwfGetProtectedVolumeConfig returned a null pointer."
                    Msg.ShowDialog()
                    Msg.Dispose()
                    Msg = Nothing
                    EwfClose = EwfMgrClose(Vol)
                    Exit Sub
                End If
            Catch ex As Exception
                MsgBox("P.ToInt32 error - " & ex.ToString)
            End Try

            Try
                ' Copies the first two Int32 fields of that configuration into Counts; only
                ' Counts(1) is used below.
                Marshal.Copy(p, Counts, 0, 2)
                Marshal.FreeHGlobal(p)
                ' Pending settings are committed from the overlay before any filter-state
                ' handling, and the reboot makes them take effect. The state check then happens on
                ' the next start.
                If RegChanged Then
                    EwfMgrCommit(Vol)
                    RebootComputer()
                    Exit Sub
                End If
            Catch ex As Exception
                MsgBox("Marshal.Copy(P) error - " & ex.ToString)
            End Try


            ' A zero second field is taken as the filter being on. The marker left by an earlier
            ' enable attempt is removed, and the one-time touchscreen calibration then runs.
            If Counts(1) = 0 Then
                Try
                    If File.Exists("D:\Active\EwfDisabled.txt") Then
                        File.Delete("D:\Active\EwfDisabled.txt")
                    End If
                    EwfClose = EwfMgrClose(Vol)
                    retval = CheckTSCalibration()
                    If retval Then
                        MsgBox("The system will re-boot to commit the TouchScreen calibration changes.")
                        RebootComputer()
                    End If
                    Exit Sub
                Catch ex As Exception
                    MsgBox("EWF Ok - " & ex.ToString)
                End Try
            Else
                'EwfLevel <> 0; Check if it's ew-disabled

                Try
                    ' The marker still exists from the last boot, which means the enable attempt
                    ' before that reboot did not take effect. The method reports this and stops
                    ' instead of rebooting again.
                    If File.Exists("D:\Active\EwfDisabled.txt") Then
                        Dim Msg As frmMsgTimeout
                        Msg = New frmMsgTimeout()
                        Msg.Message = "Ewf Enable did not work. - Contact QUAVOVEX"
                        Msg.ShowDialog()
                        Msg.Dispose()
                        Msg = Nothing
                        EwfClose = EwfMgrClose(Vol)
                        Exit Sub
                    Else
                        'First create EwfDisabled.txt
                        Dim EwfTxt As StreamWriter = File.CreateText("D:\Active\EwfDisabled.txt")
                        EwfTxt.Write("Ewf found disabled.")
                        EwfTxt.Close()
                        EwfEnable = EwfMgrEnable(Vol)
                        If EwfEnable = False Then
                            Dim Msg As frmMsgTimeout
                            Msg = New frmMsgTimeout()
                            Msg.Message = "EwfMgrEnable Returned False"
                            Msg.ShowDialog()
                            Msg.Dispose()
                            Msg = Nothing
                            EwfClose = EwfMgrClose(Vol)
                        Else
                            EwfClose = EwfMgrClose(Vol)
                            Dim Msg As frmMsgTimeout
                            Msg = New frmMsgTimeout()
                            Msg.Message = "Ewf was found disabled - The system will re-boot to enable it."
                            Msg.ShowDialog()
                            Msg.Dispose()
                            Msg = Nothing
                            RebootComputer()
                            Exit Sub
                        End If
                    End If
                Catch ex As Exception
                    MsgBox("EWF disabled error - " & ex.ToString)
                End Try
            End If

        Catch ex As Exception
            MsgBox("Get EWF Status Error: " & ex.ToString & vbCrLf & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True only when it rewrites the DevicePath value under HKLM. It returns False when
    ''' the value already holds the quoted driver folder as an expandable string, and also when the
    ''' key or value cannot be read or written.
    ''' </summary>
    Public Function CheckEdgePortInstall() As Boolean
        Dim strRegPath As String = "SOFTWARE\\Microsoft\\Windows\\CurrentVersion"
        Dim result As Int32
        Dim SubKey As Int32
        Dim KeyString As String = "DevicePath"
        Dim SubKeyType As Int32 = 0
        Dim Value(255) As Byte
        Dim ValueLength As Int32 = 256
        Dim ValString As String, i As Int32

        '1)	Check to ensure that the registry keys exist to show the 
        'system knows where to find the drivers: 
        '1.	[HKEY_LOCAL_MACHINE\Software\Microsoft\Windows\CurrentVersion] 
        '"DevicePath"=expand:"%SystemRoot%\inf;C:\Edgeport Drivers" 

        Dim j As Int32
        Try
            'Open registry sub key for read
            result = RegOpenKeyEx(HKEY_LOCAL_MACHINE, strRegPath, 0, 3, SubKey)
            If result <> ERROR_SUCCESS Then
                Return False
            End If
            'Query DevicePath key value
            result = RegQueryValueEx(SubKey, KeyString, 0, SubKeyType, Value(0), ValueLength)
            If result <> ERROR_SUCCESS Then
                RegCloseKey(SubKey)
                Return False
            End If
            ValString = ""
            ' After the query ValueLength counts the bytes including the terminating zero, so the
            ' loop stops one byte short. For example, "ab" plus its terminator gives ValueLength
            ' 3, and i runs 0 to 1.
            For i = 0 To ValueLength - 2
                ValString &= Chr(Value(i))
            Next
            If InStr(ValString, """C:\Edgeport Drivers""") > 0 And SubKeyType = REG_EXPAND_SZ Then
                'OK
                RegCloseKey(SubKey)
            Else
                'Write new DevicePath value
                ValString = "%SystemRoot%\inf;""C:\Edgeport Drivers"""
                ' ValueLength is the character count, one byte per character. The array gets one
                ' extra slot for a zero terminator, and ValueLength + 1 bytes are passed to
                ' RegSetValueEx so the terminator is stored too.
                ValueLength = Len(ValString)
                ReDim Value(ValueLength)
                For j = 0 To ValueLength - 1
                    Value(j) = Asc(Mid(ValString, j + 1, 1))
                Next j
                Value(ValueLength) = 0
                result = RegSetValueEx(SubKey, KeyString, 0, REG_EXPAND_SZ, Value(0), ValueLength + 1)
                'Close RegistryKey
                RegCloseKey(SubKey)
                If result <> ERROR_SUCCESS Then
                    Return False
                End If
                Return True
            End If
        Catch ex As Exception
            Return False
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Runs a batch file that writes D:\ACTIVE\EPConfig.txt, and scans it for the hub's device name
    ''' and for port lines mapped to COM24–COM31. If the mapping is incomplete, it runs a remap
    ''' batch with that name and returns True; in every other case it returns False.
    ''' </summary>
    Public Function CheckEdgePortConfig() As Boolean

        'If the EP configuration file has port device names not in the Edgeport configuration file,
        'then remap EP7 on COM 24-27 and EP4 on COM 28-31
        'RdEPName.bat reads the unit desktop and produces a text file EPConfig.txt if it's successful
        Dim ConfigString As String, i As Int32
        Dim Port1 As String, Port2 As String, Port3 As String, Port4 As String
        Dim Port5 As String, Port6 As String, Port7 As String, Port8 As String
        Dim Found As Int32 = 0, DeviceString As String = "", EP4Present As Boolean = False


        CheckEdgePortConfig = False

        Port1 = "Port 01: COM24"
        Port2 = "Port 02: COM25"
        Port3 = "Port 03: COM26"
        Port4 = "Port 04: COM27"
        Port5 = "Port 05: COM28"
        Port6 = "Port 06: COM29"
        Port7 = "Port 07: COM30"
        Port8 = "Port 08: COM31"

        Try
            ' Shell waits for the batch to finish, so the text file is complete before it is
            ' opened. A missing file makes the StreamReader constructor throw; the error is shown
            ' and False is returned.
            Shell("RdEPName.bat", AppWinStyle.MinimizedFocus, True)
            Dim EPConfig As StreamReader
            EPConfig = New StreamReader("D:\ACTIVE\EPConfig.txt")
            If Not EPConfig Is Nothing Then
                ConfigString = "Start"
                ' Seeding with "Start" lets the loop run. At end of file ReadLine returns Nothing,
                ' that pass's InStr calls all return 0, and the loop then ends.
                While Not ConfigString Is Nothing
                    Try
                        ConfigString = EPConfig.ReadLine
                    Catch ex As Exception

                    End Try

                    i = InStr(ConfigString, "Device Name:")
                    If i > 0 Then
                        ' "Device Name:" is 12 characters, so everything through the colon is
                        ' dropped. For "Device Name: Hub1" (i = 1, length 17), Right keeps 5
                        ' characters, " Hub1", and LTrim gives "Hub1". If several lines carry a
                        ' name, the last one wins.
                        ConfigString = Right(ConfigString, Len(ConfigString) - (i + 11))
                        DeviceString = LTrim(ConfigString)

                    End If

                    ' Any line showing a fifth port marks the hub as having more than four ports,
                    ' whatever COM number that port has.
                    If InStr(ConfigString, "Port 05:") > 0 Then EP4Present = True

                    If InStr(ConfigString, Port1) > 0 Then Found += 1
                    If InStr(ConfigString, Port2) > 0 Then Found += 1
                    If InStr(ConfigString, Port3) > 0 Then Found += 1
                    If InStr(ConfigString, Port4) > 0 Then Found += 1
                    If InStr(ConfigString, Port5) > 0 Then Found += 1
                    If InStr(ConfigString, Port6) > 0 Then Found += 1
                    If InStr(ConfigString, Port7) > 0 Then Found += 1
                    If InStr(ConfigString, Port8) > 0 Then Found += 1
                End While
                EPConfig.Close()

                'A device name with command characters is not passed to the batch files
                If DeviceString.IndexOfAny(New Char() {"&"c, "|"c, "<"c, ">"c, "^"c, """"c, "%"c}) >= 0 Then
                    DeviceString = ""
                End If

                ' A remap needs a device name and a mismatch. For example, a four-port hub with
                ' COM24–COM27 found gives Found = 4 and is left alone, while a hub with a fifth
                ' port and only 6 matching lines gets ReMapEP.bat.
                If DeviceString <> "" And (Found < 4 Or (Found < 8 And EP4Present)) Then
                    'The EdgePort config needs to be changed
                    If EP4Present Then
                        'Rebuild EP config with only one hub
                        Shell("ReMapEP.bat " & DeviceString, AppWinStyle.MinimizedFocus, True)
                    Else
                        Shell("ReMapEP4.bat " & DeviceString, AppWinStyle.MinimizedFocus, True)
                    End If
                    Return True
                End If
            Else
                'EPConfig is Nothing - File doesn't exist?
                MsgBox("No text file")
            End If

        Catch ex As Exception
            MsgBox(ex.ToString)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Runs the touchscreen calibration once per unit and returns True only when it has just done
    ''' so; the caller then reboots. The marker file on D: makes any later call return False at
    ''' once.
    ''' </summary>
    Public Function CheckTSCalibration() As Boolean

        Try
            If File.Exists("D:\Active\TSCalDone.txt") Then
                Return False
            End If
        Catch ex As Exception
            MsgBox("CheckTS Error: " & ex.ToString)
            Return False
        End Try

        Try
            Dim Reg As RegistryKey
            ' OpenSubKey returns Nothing when the key is missing. SetValue then throws, which is
            ' caught below and returns False before calibration starts.
            Reg = Registry.CurrentUser.OpenSubKey("Control Panel\\Desktop", True)
            Reg.SetValue("ScreenSaveTimeOut", "900")
            Reg.SetValue("ScreenSaveActive", "1")
            Reg = Registry.Users.OpenSubKey(".DEFAULT\\Control Panel\\DeskTop", True)
            Reg.SetValue("ScreenSaveTimeOut", "900")
            Reg.SetValue("ScreenSaveActive", "1")

            'Show calibration wait dialog
            Dim CalWait As frmCalWait = New frmCalWait()
            CalWait.ShowDialog()
            CalWait.Dispose()
            ' Waits for the calibration program to exit before the overlay is committed, so its
            ' saved settings are included in the commit.
            Shell("C:\Program Files\EloTouchSystems\EloVa.exe", AppWinStyle.NormalFocus, True)
            Dim EwfVol As Int32, VolStr(40) As Byte, FullPath As String, EwfClose As Boolean
            FullPath = "\\.\" & "C:"
            BuildUnicodeArray(FullPath, VolStr)
            EwfVol = EwfMgrOpenProtected(VolStr)
            If EwfVol = -1 Then
                MsgBox("EwfMgrOpenProtected failed - make sure volume exists.")
                ' Exit Function returns False and writes no marker file, so calibration runs again
                ' on the next check.
                Exit Function
            End If
            If EwfMgrCommit(EwfVol) = False Then
            End If
            EwfClose = EwfMgrClose(EwfVol)
            ' The marker is written only after a successful open and close of the volume, so an
            ' earlier failure leaves calibration pending.
            Dim EwfTxt As StreamWriter = File.CreateText("D:\Active\TSCalDone.txt")
            EwfTxt.Write("TouchScreen has been calibrated.")
            EwfTxt.Close()
            Return True
        Catch ex As Exception
            MsgBox("Error in ELO Cal: " & ex.ToString)
            Return False
        End Try

    End Function

End Module
