Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Runtime.InteropServices
Imports B310CTRL.clsB310Loop
Imports B310CTRL.clsQUAVOVEXEventLogger
Partial Module Module1
    '=====================================================================================================================
    Public Const VERSION As String = "Revision BF510 Rev 02.02.0006"
    '=====================================================================================================================
	'System Constants
	Public Const EWX_REBOOT As Integer = 2 'reboot the system
	''' <summary>
	''' ExitWindowsEx flags combine with Or, so EWX_REBOOT Or EWX_FORCE = 6 reboots and forces
	''' running applications to close instead of waiting for them.
	''' </summary>
	Public Const EWX_FORCE As Integer = 4 'Close all apps by force
	''' <summary>
	''' These are access rights for the DesiredAccess mask of OpenProcessToken; together they give
	''' &amp;H20 Or &amp;H8 = &amp;H28, which allows both reading and adjusting the token's
	''' privileges.
	''' </summary>
	Public Const TOKEN_ADJUST_PRIVILEGES As Integer = &H20
	Public Const TOKEN_QUERY As Integer = &H8
	''' <summary>
	''' This is the attribute value that marks a privilege as enabled in the TOKEN_PRIVILEGES entry
	''' handed to AdjustTokenPrivileges.
	''' </summary>
	Public Const SE_PRIVILEGE_ENABLED As Integer = &H2
	
	'Starting Programs Constants
	Public Const SW_SHOWNORMAL As Integer = 1
	''' <summary>
	''' Win32 handle-opening calls return -1 on failure, so a returned handle is compared against
	''' this value rather than against zero.
	''' </summary>
	Public Const INVALID_HANDLE_VALUE As Integer = -1
	
	'Screen Saver Action Constants
	Public Const SPI_SCREENSAVEACTIVE As Integer = 17
	''' <summary>
	''' The SPI_ values are Action codes for SystemParametersInfo, and the SPIF_ values go in
	''' fWinIni; they combine, so 1 Or 2 = 3 both saves the setting to the user profile and
	''' broadcasts the change.
	''' </summary>
	Public Const SPI_SCREENSAVETIMEOUT As Integer = 15
	Public Const SPIF_SENDCHANGE As Integer = 2
	Public Const SPIF_UPDATEINIFILE As Integer = 1
	
	'Registry Keys Constants
	Public Const HKEY_CLASSES_ROOT As Long = &H80000000
	''' <summary>
	''' Unsuffixed hex literals that fit in 32 bits are Integer, so these root keys hold negative
	''' numbers widened to Long; narrowing them back to RegOpenKeyEx's Integer hKey keeps the same
	''' bit pattern.
	''' </summary>
	Public Const HKEY_CURRENT_USER As Long = &H80000001
	Public Const HKEY_LOCAL_MACHINE As Long = &H80000002
	
	Public Const HKEY_USERS As Long = &H80000003
	
	'Registry Keys Options
	Public Const KEY_QUERY_VALUE As Integer = &H1&
	''' <summary>
	''' Access rights are Or-ed into the Accessmask of RegOpenKeyEx, e.g. KEY_QUERY_VALUE Or
	''' KEY_SET_VALUE = 3 to both read and write values under the opened key.
	''' </summary>
	Public Const KEY_SET_VALUE As Integer = &H2
	Public Const KEY_CREATE_SUB_KEY As Integer = &H4 'reserved by the system
	Public Const KEY_ENUMERATE_SUB_KEYS As Integer = &H8 'reserved by the system
	Public Const KEY_NOTIFY As Integer = &H10
	
	'Registry Types
	Public Const REG_NONE As Integer = 0 'No value type
	''' <summary>
	''' The value type tells RegSetValueEx how to read the bytes in pData, and RegQueryValueEx
	''' reports it back through RegType.
	''' </summary>
	Public Const REG_SZ As Integer = 1 'Unicode nul terminated string
	Public Const REG_EXPAND_SZ As Integer = 2 'Unicode nul terminated string w/enviornment var
	Public Const REG_BINARY As Integer = 3 'Free form binary
	Public Const REG_DWORD As Integer = 4 '32-bit number
	Public Const REG_LINK As Integer = 6 'Symbolic Link (Unicode)
	Public Const REG_MULTI_SZ As Integer = 7 'Multiple Unicode strings
	
	'Win32 return and flag values
	Public Const ERROR_SUCCESS As Integer = 0
	Public Const ENUM_CURRENT_SETTINGS As Integer = -1
	Public Const CDS_UPDATEREGISTRY As Integer = 1
	
	'Get the Drive Type
	'Module Drive Types
	Public Declare Function GetDriveType Lib "kernel32" Alias "GetDriveTypeA" (ByVal nDrive As String) As Integer

	''' <summary>
	''' pDevName is an Integer, so passing 0 sends a null name, which selects the current display
	''' device; pDevMode is filled with the settings for mode number ModeNum.
	''' </summary>
	<DllImport("User32.dll", EntryPoint:="EnumDisplaySettings")>
	Public Function EnumDisplaySettings(ByVal pDevName As Integer, ByVal ModeNum As Integer, ByRef pDevMode As DEVMODE) As Integer
	End Function

	''' <summary>
	''' ChangeDisplaySettings applies the fields of pDevMode; Flags of 0 changes the mode for the
	''' running session only.
	''' </summary>
	<DllImport("User32.dll", EntryPoint:="ChangeDisplaySettings")>
	Public Function ChangeDisplaySettings(ByRef pDevMode As DEVMODE, ByVal Flags As Integer) As Integer
	End Function
	
	''' <summary>
	''' ExitWindowsEx fails unless the process has the shutdown privilege enabled; the token calls
	''' below are the usual way to enable it: open the current process token, look up the privilege
	''' LUID, adjust it, then close the token.
	''' </summary>
	<DllImport("User32.dll", EntryPoint:="ExitWindowsEx")>
	Public Function ExitWindowsEx(ByVal Flags As Integer, ByVal Reason As Integer) As Boolean
	End Function

	<DllImport("Advapi32.dll", EntryPoint:="OpenProcessToken")>
	Public Function OpenProcessToken(ByVal ProcHandle As Integer, ByVal DesiredAccess As Integer, ByRef TokenHandle As Integer) As Boolean
	End Function

	''' <summary>
	''' PrevState and ReturnLen are Integers, so passing 0 sends null pointers and the previous
	''' privilege state is not returned.
	''' </summary>
	<DllImport("Advapi32.dll", EntryPoint:="AdjustTokenPrivileges")>
	Public Function AdjustTokenPrivileges(ByVal TokenHandle As Integer, ByVal DisableAll As Integer, ByRef NewState As TOKEN_PRIVILEGES, ByVal Bufferlen As Integer, ByVal PrevState As Integer, ByVal ReturnLen As Integer) As Boolean
	End Function

	<DllImport("Advapi32.dll", EntryPoint:="LookupPrivilegeValue")>
	Public Function LookupPrivilegeValue(ByVal SystemName As String, ByVal Name As String, ByRef PLuid As LUID) As Boolean
	End Function

	<DllImport("Kernel32.dll", EntryPoint:="CloseHandle")>
	Public Function CloseHandle(ByVal handle As Integer) As Boolean
	End Function

	''' <summary>
	''' GetCurrentProcess returns a pseudo-handle (-1) that needs no CloseHandle; the token handle
	''' from OpenProcessToken does need one.
	''' </summary>
	<DllImport("Kernel32.dll", EntryPoint:="GetCurrentProcess")>
	Public Function GetCurrentProcess() As Integer
	End Function
	
	''' <summary>
	''' ShellExecute returns a value greater than 32 on success; Show takes a window-show code such
	''' as SW_SHOWNORMAL.
	''' </summary>
	<DllImport("Shell32.dll", EntryPoint:="ShellExecute")>
	Public Function ShellExecute(ByVal WndHandle As Integer, ByVal Operation As String, ByVal File As String, ByVal Params As String, ByVal Directory As String, ByVal Show As Integer) As Integer
	End Function

	''' <summary>
	''' FlushFileBuffers forces data still buffered for the handle out to disk before the call
	''' returns.
	''' </summary>
	<DllImport("Kernel32.dll", EntryPoint:="FlushFileBuffers")>
	Public Function FlushFileBuffers(ByVal Handle As Integer) As Boolean
	End Function

	''' <summary>
	''' The handle returned here is what the other EwfMgr calls take, and it is released with
	''' EwfMgrClose.
	''' </summary>
	<DllImport("ewfapi.dll", EntryPoint:="EwfMgrOpenProtected")>
	Public Function EwfMgrOpenProtected(ByVal Volume() As Byte) As Integer
	End Function

	<DllImport("ewfapi.dll", EntryPoint:="EwfMgrClose")>
	Public Function EwfMgrClose(ByVal hDevice As Integer) As Boolean
	End Function

	<DllImport("ewfapi.dll", EntryPoint:="EwfMgrDisable")>
	Public Function EwfMgrDisable(ByVal hDevice As Integer, ByVal fCommit As Boolean) As Boolean
	End Function

	<DllImport("ewfapi.dll", EntryPoint:="EwfMgrEnable")>
	Public Function EwfMgrEnable(ByVal hDevice As Integer) As Boolean
	End Function

	<DllImport("ewfapi.dll", EntryPoint:="EwfMgrCommit")>
	Public Function EwfMgrCommit(ByVal hDevice As Integer) As Boolean
	End Function

	''' <summary>
	''' The returned IntPtr points to a buffer allocated by the EWF API, not to managed memory.
	''' </summary>
	<DllImport("ewfapi.dll", EntryPoint:="EwfMgrGetProtectedVolumeConfig")>
	Public Function EwfMgrGetProtectedVolumeConfig(ByVal hDevice As Integer) As IntPtr
	End Function

	<DllImport("winmm.dll", EntryPoint:="PlaySound")>
	Public Function PlaySound(ByVal Name As String, ByVal hMod As Integer, ByVal Flags As Integer) As Integer
	End Function

	''' <summary>
	''' For auxSetVolume and waveOutSetVolume, the low word of Volume is the left channel and the
	''' high word the right, so &amp;HFFFF in both words is full volume on both sides.
	''' </summary>
	<DllImport("winmm.dll", EntryPoint:="auxSetVolume")>
	Public Function auxSetVolume(ByVal DeviceNum As Integer, ByVal Volume As Integer) As Integer
	End Function

	<DllImport("winmm.dll", EntryPoint:="waveOutSetVolume")>
	Public Function waveOutSetVolume(ByVal DeviceNum As Integer, ByVal Volume As Integer) As Integer
	End Function
	
	''' <summary>
	''' Param carries the value itself: seconds for SPI_SCREENSAVETIMEOUT, nonzero or zero to switch
	''' the saver on or off for SPI_SCREENSAVEACTIVE.
	''' </summary>
	<DllImport("user32.dll", EntryPoint:="SystemParametersInfo")>
	Public Function SystemParametersInfo(ByVal Action As Integer, ByVal Param As Integer, ByVal pVoid As Integer, ByVal fWinIni As Integer) As Boolean
	End Function
	
	''' <summary>
	''' A name set through SetComputerName takes effect only after the next restart.
	''' </summary>
	<DllImport("Kernel32.dll", EntryPoint:="SetComputerName")>
	Public Function SetComputerName(ByVal NewName As String) As Boolean
	End Function

	''' <summary>
	''' Size goes in as the length of NameBuff and comes back as the number of characters written,
	''' excluding the terminating null.
	''' </summary>
	<DllImport("Kernel32.dll", EntryPoint:="GetComputerName")>
	Public Function GetComputerName(ByVal NameBuff() As Byte, ByRef Size As Integer) As Boolean
	End Function
	
	<DllImport("susi.dll", EntryPoint:="SusiDllInit")>
	Public Function SusiDllInit() As Boolean
	End Function

	<DllImport("susi.dll", EntryPoint:="SusiIOAvailable")>
	Public Function SusiIOAvailable() As Boolean
	End Function

	''' <summary>
	''' The counts come back only through the ByRef arguments; the Boolean reports whether the call
	''' succeeded.
	''' </summary>
	<DllImport("susi.dll", EntryPoint:="SusiIOCountEx")>
	Public Function SusiIOCountEx(ByRef InCount As Integer, ByRef OutCount As Integer) As Boolean
	End Function

	<DllImport("susi.dll", EntryPoint:="SusiIOSetDirection")>
	Public Function SusiIOSetDirection(ByVal PinNum As Integer, ByVal Dir As Integer, ByRef PinDirMask As Integer) As Boolean
	End Function

	<DllImport("susi.dll", EntryPoint:="SusiIOWriteEx")>
	Public Function SusiIOWriteEx(ByVal PinNum As Integer, ByVal OutStatus As Integer) As Boolean
	End Function
	
	''' <summary>
	''' RegOpenKeyEx returns 0 on success and puts the opened key in Result, which must later be
	''' released with RegCloseKey.
	''' </summary>
	<DllImport("Advapi32.dll", EntryPoint:="RegOpenKeyEx")>
	Public Function RegOpenKeyEx(ByVal hKey As Integer, ByVal lpSubKey As String, ByVal Options As Integer, ByVal Accessmask As Integer, ByRef Result As Integer) As Integer
	End Function

	<DllImport("Advapi32.dll", EntryPoint:="RegSetValueEx")>
	Public Function RegSetValueEx(ByVal hKey As Integer, ByVal lpValueName As String, ByVal Reserved As Integer, ByVal RegType As Integer, ByRef pData As Byte, ByVal DataLen As Integer) As Integer
	End Function

	''' <summary>
	''' pData is ByRef Byte, so the first element of a byte array is passed and the call writes from
	''' there; DataLen goes in as the buffer size and returns the byte count stored.
	''' </summary>
	<DllImport("Advapi32.dll", EntryPoint:="RegQueryValueEx")>
	Public Function RegQueryValueEx(ByVal hKey As Integer, ByVal lpValueName As String, ByVal Reserved As Integer, ByRef RegType As Integer, ByRef pData As Byte, ByRef DataLen As Integer) As Integer
	End Function

	<DllImport("Advapi32.dll", EntryPoint:="RegCloseKey")>
	Public Function RegCloseKey(ByVal hKey As Integer) As Integer
	End Function
	
    ''' <summary>
    ''' Makes RM, the screen texts, in the language of the main settings (MainIni.Language).
    ''' </summary>
    Public Sub MakeResMgr()
        RM = New clsResMgr
        Select Case MainIni.Language
            Case "English"
                RM.Language = clsResMgr.Lang.English
            Case "German"
                RM.Language = clsResMgr.Lang.German
            Case "French"
                RM.Language = clsResMgr.Lang.French
            Case "Spanish"
                RM.Language = clsResMgr.Lang.Spanish
        End Select
    End Sub

    '=====================================================================================================================
    'Change in Screen Resolution Messege Counter
    Private MsgFlag As Boolean = False
    '=====================================================================================================================
    Public Sub PositionScreen(ByRef oForm As Form)
        Try

            Dim iResolution As Integer

            iResolution = 0

            oForm.FormBorderStyle = Windows.Forms.FormBorderStyle.None
            ' The form is sized to 800 x 472 pixels; with Left at -2 its right edge lands at 798
            ' and its bottom at 74 + 472 = 546.
            oForm.Width = 800
            oForm.Height = 460 + 12

            oForm.Left = -2
            oForm.Top = 0 + 74

            oForm.MaximizeBox = False
            oForm.MinimizeBox = False

            ' Manual start position makes the form keep the Left and Top set above instead of
            ' letting Windows choose where it opens.
            oForm.StartPosition = Windows.Forms.FormStartPosition.Manual
            oForm.WindowState = Windows.Forms.FormWindowState.Normal
            oForm.AllowDrop = False

        Catch z As Exception
            MsgBox(z.Message + vbNewLine + vbNewLine + z.StackTrace, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical + MsgBoxStyle.DefaultButton1, "ERROR:Module1-PositionScreen")
            ' The message box is always shown; the file log entry is written only when EvLogger
            ' exists.
            If EvLogger Is Nothing Then Exit Sub
            EvLogger.LogEvent(LogType.ERR, LogTargets.File, z.Message & z.StackTrace)
        Finally
        End Try
    End Sub

    Public Sub PositionDialog(ByVal oForm As Form)

        Try
            Dim iResolution As Integer
            iResolution = 0

            ' The dialog is 796 x 476 at (2, 40), so its right edge is also at 798 like
            ' PositionScreen's forms, but it starts 34 pixels higher and ends at 516 instead of
            ' 546.
            oForm.Width = 800 - 4
            oForm.Height = 460 + 12 + 4

            oForm.Left = 0 + 2
            oForm.Top = 0 + 40

            oForm.MaximizeBox = False
            oForm.MinimizeBox = False

            oForm.StartPosition = Windows.Forms.FormStartPosition.Manual
            oForm.WindowState = Windows.Forms.FormWindowState.Normal
            oForm.AllowDrop = False

        Catch z As Exception
            MsgBox(z.Message + vbNewLine + vbNewLine + z.StackTrace, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical + MsgBoxStyle.DefaultButton1, "ERROR:Module1-PositionDialog")
            If EvLogger Is Nothing Then Exit Sub
            EvLogger.LogEvent(LogType.ERR, LogTargets.File, z.Message & z.StackTrace)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' SendDBtoDLL fills a string slot table, converts each slot and writes it into the loop object
    ''' goLoops(iUnit, iLoop) and into gLoopFormat; iUnit and iLoop index both arrays the same way.
    ''' </summary>
    Public Sub SendDBtoDLL(ByVal iUnit As Integer, ByVal iLoop As Integer)
        Try
            Dim vParams(60) As String
            Dim ip As Integer
            Dim iCnt As Integer
            Dim iPort As Integer
            Dim iCh As Integer

            iCnt = 0
            ip = 0

            iPort = 0
            iCh = 0

            ' Every slot is set to "255" here, so each conversion below sees 255: CInt and CSng
            ' give 255, and CBool gives True because the number is nonzero.
            For ip = 0 To 59
                vParams(ip) = "255"
            Next

            goLoops(iUnit, iLoop).LpName = vParams(1)

            ' parameter(50) control loop input
            iPort = CInt(vParams(22))
            iCh = CInt(vParams(23))
            ip = CInt(vParams(25))
            ' A value of 0 or 255 jumps past the assignment; with every slot at "255", the input,
            ' output and aux device assignments are all skipped.
            If (ip = 255) Or (ip = 0) Then GoTo 230
            ' The Assign methods take the channel before the port, the reverse of the order in
            ' which the two values are read.
            goLoops(iUnit, iLoop).AssignInputDev(iCh, iPort, ip)
230:        'parameter(51)
            iPort = CInt(vParams(29))
            iCh = CInt(vParams(31))
            ip = CInt(vParams(34))
            If (ip = 255) Or (ip = 0) Then GoTo 240
            goLoops(iUnit, iLoop).AssignOutputDevA(iCh, iPort, ip)
240:        'parameter(52)
            ' Output B reads the slot right after each of output A's slots (30/32/35 against
            ' 29/31/34), so the two outputs' fields interleave in the table.
            iPort = CInt(vParams(30))
            iCh = CInt(vParams(32))
            ip = CInt(vParams(35))
            If (ip = 255) Or (ip = 0) Then GoTo 250
            goLoops(iUnit, iLoop).AssignOutputDevB(iCh, iPort, ip)
250:        'parameter(53)
            iPort = CInt(vParams(7))
            iCh = CInt(vParams(8))
            ip = CInt(vParams(9))
            If (ip = 255) Or (ip = 0) Then GoTo 251
            goLoops(iUnit, iLoop).AssignAuxOutDev(iCh, iPort, ip)
251:        goLoops(iUnit, iLoop).LpName = vParams(1) 'parameter(0)
            goLoops(iUnit, iLoop).Units = vParams(3) 'parameter(2)
            ' CSng parses text using the current culture, so a decimal point or comma in the
            ' stored text must match the machine's culture settings.
            goLoops(iUnit, iLoop).CascadeFrom = CInt(vParams(11)) 'parameter(3)
            goLoops(iUnit, iLoop).CascadeGain = CSng(vParams(12)) 'parameter(4)
            ' CBool accepts numeric text (nonzero is True) or True/False; any other text throws,
            ' and the Catch then leaves every property written before that point holding its new
            ' value.
            goLoops(iUnit, iLoop).CascLinear = CBool(vParams(13)) 'parameter(5)
            goLoops(iUnit, iLoop).CascadeHiLim = CSng(vParams(14)) 'parameter(6)
            goLoops(iUnit, iLoop).CascadeLoLim = CSng(vParams(15)) 'parameter(7)
            goLoops(iUnit, iLoop).CascadeOffset = CSng(vParams(16)) 'parameter(8)
            goLoops(iUnit, iLoop).ControlMode = CInt(vParams(17)) 'parameter(9)
            goLoops(iUnit, iLoop).DeadBand = CSng(vParams(18)) 'parameter(10)
            goLoops(iUnit, iLoop).DGain = CSng(vParams(19)) 'parameter(11)
            goLoops(iUnit, iLoop).EnableCalibration = CBool(vParams(20)) 'parameter(12)
            goLoops(iUnit, iLoop).IGain = CSng(vParams(21)) 'parameter(13)
            goLoops(iUnit, iLoop).LoopType = CInt(vParams(26)) 'parameter(14)
            goLoops(iUnit, iLoop).NormConst = CSng(vParams(27)) 'parameter(15)
            goLoops(iUnit, iLoop).OutputAction = CInt(vParams(28)) 'parameter(16)
            goLoops(iUnit, iLoop).OutputMult = CSng(vParams(33)) 'parameter(17)
            goLoops(iUnit, iLoop).PGain = CSng(vParams(37)) 'parameter(18)
            goLoops(iUnit, iLoop).Primary = CBool(vParams(38)) 'parameter(19)
            goLoops(iUnit, iLoop).PWMPeriod = CInt(vParams(39)) 'parameter(20)
            goLoops(iUnit, iLoop).Sensitivity = CSng(vParams(41)) 'parameter(21)
            goLoops(iUnit, iLoop).SPHighLimit = CSng(vParams(42)) 'parameter(22)
            goLoops(iUnit, iLoop).SPLowLimit = CSng(vParams(43)) 'parameter(23)
            goLoops(iUnit, iLoop).SetPoint = CSng(vParams(2)) 'parameter(1)
            goLoops(iUnit, iLoop).InputOffset = CInt(vParams(24)) 'parameter(55)
            goLoops(iUnit, iLoop).CalSpanGain = CSng(vParams(10)) 'parameter(48)

            goLoops(iUnit, iLoop).ZeroStandard = CSng(vParams(46)) 'parameter(26)

            goLoops(iUnit, iLoop).Sensitivity = CSng(vParams(41)) 'parameter(21)

            ' Only a value of exactly 1 selects the 0-20 mA range; any other number, including
            ' 255, clears it.
            If CInt(vParams(47)) = 1 Then
                goLoops(iUnit, iLoop).mAmp0To20 = True
            Else
                goLoops(iUnit, iLoop).mAmp0To20 = False
            End If

            goLoops(iUnit, iLoop).Active = CBool(vParams(6)) 'parameter(3)

            ' The format value is stored in the module-level gLoopFormat array rather than in the
            ' loop object.
            gLoopFormat(iUnit, iLoop) = CInt(vParams(48))  'parameter(44)

        Catch z As Exception
            MsgBox(z.Message + vbNewLine + vbNewLine + z.StackTrace, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical + MsgBoxStyle.DefaultButton1, "ERROR:Module1-SendDBtoDLL")
            If EvLogger Is Nothing Then Exit Sub
            EvLogger.LogEvent(LogType.ERR, LogTargets.File, z.Message & z.StackTrace)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' LoadIniFile returns the whole text of sFile, or an empty string when reading throws.
    ''' </summary>
    Public Function LoadIniFile(ByVal sFile As String) As String
        Dim S As String = ""
        Dim strText As String = ""


        Try
            ' Dir returns an empty string when no file matches, but after the message the read is
            ' still attempted.
            If Dir(sFile) = "" Then
                MsgBox("Cannot Load file " & sFile & ".", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical + MsgBoxStyle.DefaultButton1, "ERROR - LoadConfigFile")
            End If
            S = sFile

            strText = ReadTextFile(S)

        Catch z As Exception
            MsgBox(z.Message + vbNewLine + vbNewLine + z.StackTrace, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical + MsgBoxStyle.DefaultButton1, "ERROR:Module1-LoadIniFile")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(LogType.ERR, LogTargets.File, z.Message & z.StackTrace)
            End If

            ' Clearing strText makes every failure return an empty string, so callers cannot tell
            ' an unreadable file from an empty one.
            strText = ""
        Finally
            'NOTHING
        End Try
        LoadIniFile = strText
    End Function
End Module
