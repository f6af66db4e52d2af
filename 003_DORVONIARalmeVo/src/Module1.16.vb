' Declares module-wide constants and Win32 entry points (privileges and shutdown, computer name,
' write-filter management, sound) for use across the program, plus helpers that place forms at
' fixed screen coordinates, push one loop's configuration values into the shared goLoops
' controller objects, and read a text configuration file. Each helper traps its own exceptions,
' shows the message and stack trace in a critical message box, and writes them to EvLogger when
' that logger exists, so failures are reported rather than propagated to the caller. SendDBtoDLL
' depends on goLoops and gLoopFormat already covering the unit and loop indexes it is given.
Imports System.Environment
Imports System.Data.OleDb
Imports System.IO
Imports System.Runtime.InteropServices
Imports B310CTRL
Imports B310CTRL.clsB310Loop

Partial Module Module1


#Region "TYPE DECLARATIONS - public user defined types used in program"

    Public Const VERSION As String = "BF115 Rev 05.01.0003"
    ''' <summary>
    ''' These carry the Win32 token access-right and privilege-attribute names; they suit the
    ''' DesiredAccess argument of OpenProcessToken and the attributes of a TOKEN_PRIVILEGES entry
    ''' passed to AdjustTokenPrivileges.
    ''' </summary>
    Public Const TOKEN_ADJUST_PRIVILEGES As Integer = 32
    Public Const TOKEN_QUERY As Integer = 8
    Public Const SE_PRIVILEGE_ENABLED As Integer = 2

    ''' <summary>
    ''' The Alias binds the ANSI export explicitly; the result is a drive-type code for the root
    ''' path passed in, such as "C:\".
    ''' </summary>
    Public Declare Function GetDriveType Lib "kernel32" Alias "GetDriveTypeA" (ByVal nDrive As String) As Integer

    <DllImport("User32.dll", EntryPoint:="ExitWindowsEx")> _
    Public Function ExitWindowsEx(ByVal Flags As Integer, ByVal Reason As Integer) As Boolean
    End Function

    <DllImport("Advapi32.dll", EntryPoint:="OpenProcessToken")> _
    Public Function OpenProcessToken(ByVal ProcHandle As Integer, ByVal DesiredAccess As Integer, ByRef TokenHandle As Integer) As Boolean
    End Function

    ''' <summary>
    ''' NewState is ByRef so the structure is marshalled as a pointer, while PrevState and ReturnLen
    ''' are by-value integers, so passing 0 for both asks for no previous state back.
    ''' </summary>
    <DllImport("Advapi32.dll", EntryPoint:="AdjustTokenPrivileges")> _
    Public Function AdjustTokenPrivileges(ByVal TokenHandle As Integer, ByVal DisableAll As Integer, ByRef NewState As TOKEN_PRIVILEGES, ByVal Bufferlen As Integer, ByVal PrevState As Integer, ByVal ReturnLen As Integer) As Boolean
    End Function

    <DllImport("Advapi32.dll", EntryPoint:="LookupPrivilegeValue")> _
    Public Function LookupPrivilegeValue(ByVal SystemName As String, ByVal Name As String, ByRef PLuid As LUID) As Boolean
    End Function

    <DllImport("Kernel32.dll", EntryPoint:="CloseHandle")> _
    Public Function CloseHandle(ByVal handle As Integer) As Boolean
    End Function

    <DllImport("Kernel32.dll", EntryPoint:="GetCurrentProcess")> _
    Public Function GetCurrentProcess() As Integer
    End Function

    ''' <summary>
    ''' With no CharSet given, strings marshal as ANSI and the runtime looks for the A-suffixed
    ''' export, since kernel32 exports only the A and W forms of this name.
    ''' </summary>
    <DllImport("Kernel32.dll", EntryPoint:="SetComputerName")> _
    Public Function SetComputerName(ByVal NewName As String) As Boolean
    End Function

    ''' <summary>
    ''' Size is in and out: set it to the byte capacity of NameBuff before the call; on success it
    ''' holds the length of the name written without the terminating null, so only that many bytes
    ''' should be decoded.
    ''' </summary>
    <DllImport("Kernel32.dll", EntryPoint:="GetComputerName")> _
    Public Function GetComputerName(ByVal NameBuff() As Byte, ByRef Size As Integer) As Boolean
    End Function

    <DllImport("Shell32.dll", EntryPoint:="ShellExecute")> _
    Public Function ShellExecute(ByVal WndHandle As Integer, ByVal Operation As String, ByVal File As String, ByVal Params As String, ByVal Directory As String, ByVal Show As Integer) As Integer
    End Function

    <DllImport("Kernel32.dll", EntryPoint:="FlushFileBuffers")> _
    Public Function FlushFileBuffers(ByVal Handle As Integer) As Boolean
    End Function

    ''' <summary>
    ''' The returned handle is the one passed to the other EwfMgr calls below and released with
    ''' EwfMgrClose.
    ''' </summary>
    <DllImport("ewfapi.dll", EntryPoint:="EwfMgrOpenProtected")> _
    Public Function EwfMgrOpenProtected(ByVal Volume() As Byte) As Integer
    End Function

    <DllImport("ewfapi.dll", EntryPoint:="EwfMgrClose")> _
    Public Function EwfMgrClose(ByVal hDevice As Integer) As Boolean
    End Function

    ''' <summary>
    ''' fCommit chooses whether the overlay's pending changes are written to the protected volume as
    ''' protection is turned off.
    ''' </summary>
    <DllImport("ewfapi.dll", EntryPoint:="EwfMgrDisable")> _
    Public Function EwfMgrDisable(ByVal hDevice As Integer, ByVal fCommit As Boolean) As Boolean
    End Function

    <DllImport("ewfapi.dll", EntryPoint:="EwfMgrEnable")> _
    Public Function EwfMgrEnable(ByVal hDevice As Integer) As Boolean
    End Function

    <DllImport("ewfapi.dll", EntryPoint:="EwfMgrCommit")> _
    Public Function EwfMgrCommit(ByVal hDevice As Integer) As Boolean
    End Function

    ''' <summary>
    ''' Returns an unmanaged pointer to a configuration structure, which has to be read with Marshal
    ''' methods rather than used directly.
    ''' </summary>
    <DllImport("ewfapi.dll", EntryPoint:="EwfMgrGetProtectedVolumeConfig")> _
    Public Function EwfMgrGetProtectedVolumeConfig(ByVal hDevice As Integer) As IntPtr
    End Function

    <DllImport("winmm.dll", EntryPoint:="PlaySound")> _
    Public Function PlaySound(ByVal Name As String, ByVal hMod As Integer, ByVal Flags As Integer) As Integer
    End Function

    ''' <summary>
    ''' Volume packs both channels into one value: the low word is the left channel and the high
    ''' word the right, each 0 to &amp;HFFFF, so &amp;H80008000 sets both to about half.
    ''' </summary>
    <DllImport("winmm.dll", EntryPoint:="auxSetVolume")> _
    Public Function auxSetVolume(ByVal DeviceNum As Integer, ByVal Volume As Integer) As Integer
    End Function

    <DllImport("winmm.dll", EntryPoint:="waveOutSetVolume")> _
    Public Function waveOutSetVolume(ByVal DeviceNum As Integer, ByVal Volume As Integer) As Integer
    End Function

    <DllImport("user32.dll", EntryPoint:="SystemParametersInfo")> _
    Public Function SystemParametersInfo(ByVal Action As Integer, ByVal Param As Integer, ByVal pVoid As Integer, ByVal fWinIni As Integer) As Boolean
    End Function

#End Region


#Region "B310 Module Subroutines & Functions"
    ''' <summary>
    ''' Forces a fixed, non-resizable main-screen rectangle regardless of how the form was designed.
    ''' </summary>
    Sub PositionScreen(ByRef oForm As Windows.Forms.Form)
        Dim i As Integer = 0
        Try
            oForm.MaximizeBox = False
            oForm.MinimizeBox = False
            ' Manual start position lets the Left and Top values below take effect when the form
            ' is first shown, and Normal state keeps a maximized state from overriding the fixed
            ' size.
            oForm.StartPosition = Windows.Forms.FormStartPosition.Manual
            oForm.WindowState = Windows.Forms.FormWindowState.Normal
            oForm.AllowDrop = False
            oForm.Width = 800
            oForm.Height = 483
            ' The resulting rectangle spans x from -2 to 798 and y from 66 to 549.
            oForm.Left = -2
            oForm.Top = 66

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-PositionScreen")
            If Not (EvLogger Is Nothing) Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Errors, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Same fixed placement approach as PositionScreen with a larger rectangle, 796 by 526 at (2,
    ''' 24), so x runs 2 to 798 and y 24 to 550, sharing the right edge at 798.
    ''' </summary>
    Sub PositionDialog(ByVal oForm As System.Windows.Forms.Form)
        Dim i As Integer = 0
        Try
            oForm.Width = 796
            oForm.Height = 526
            oForm.Left = 2
            oForm.Top = 24
            oForm.MaximizeBox = False
            oForm.MinimizeBox = False
            oForm.StartPosition = Windows.Forms.FormStartPosition.Manual
            oForm.WindowState = Windows.Forms.FormWindowState.Normal
            oForm.AllowDrop = False

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-PositionDialog")
            If Not (EvLogger Is Nothing) Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Errors, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Copies one loop's configuration from a string array, indexed by fixed field positions, into
    ''' goLoops(iUnit, iLoop), assigning devices first and then the tuning, limit and calibration
    ''' properties.
    ''' </summary>
    Sub SendDBtoDLL(ByVal iUnit As Integer, ByVal iLoop As Integer)
        Dim sElements(60) As String
        Dim iIndex As Integer = 0
        Dim iID As Integer
        Dim iChID As Integer
        Dim iChtype As Integer

        Try
            'initialize element array
            iID = 0
            iChID = 0
            iChtype = 0
            iIndex = 0
            ' Every slot used starts as "255"; index 60 is left Nothing, and no index above 48 is
            ' read below.
            For iIndex = 0 To 59
                sElements(iIndex) = "255"
            Next iIndex

            goLoops(iUnit, iLoop).LpName = sElements(1)
            iChID = CInt(sElements(22))
            iID = CInt(sElements(23))
            iChtype = CInt(sElements(25))
            ' A channel type of 255 or 0 means no device; otherwise, for example, elements 22, 23
            ' and 25 holding "4", "1" and "3" call AssignInputDev(1, 4, 3), with the ID before the
            ' channel ID.
            If iChtype = 255 Or iChtype = 0 Then
            Else
                goLoops(iUnit, iLoop).AssignInputDev(iID, iChID, iChtype)
            End If
            ' Output A, output B and auxiliary output each take channel ID, ID and type from their
            ' own index triple (29/31/34, 30/32/35, 7/8/9) under the same 255-or-0 rule.
            iChID = CInt(sElements(29))
            iID = CInt(sElements(31))
            iChtype = CInt(sElements(34))
            If iChtype = 255 Or iChtype = 0 Then
            Else
                goLoops(iUnit, iLoop).AssignOutputDevA(iID, iChID, iChtype)
            End If
            iChID = CInt(sElements(30))
            iID = CInt(sElements(32))
            iChtype = CInt(sElements(35))
            If iChtype = 255 Or iChtype = 0 Then
            Else
                goLoops(iUnit, iLoop).AssignOutputDevB(iID, iChID, iChtype)
            End If
            iChID = CInt(sElements(7))
            iID = CInt(sElements(8))
            iChtype = CInt(sElements(9))
            If iChtype = 255 Or iChtype = 0 Then
            Else
                goLoops(iUnit, iLoop).AssignAuxOutDev(iID, iChID, iChtype)
            End If
            goLoops(iUnit, iLoop).LpName = sElements(1)
            goLoops(iUnit, iLoop).Units = sElements(3)
            ' Each CInt, CSng or CBool throws on a non-numeric element; the Catch then reports it,
            ' properties already assigned keep their new values and the rest are skipped.
            goLoops(iUnit, iLoop).CascadeFrom = CInt(sElements(11))
            goLoops(iUnit, iLoop).CascadeGain = CSng(sElements(12))
            goLoops(iUnit, iLoop).CascLinear = CBool(sElements(13))
            goLoops(iUnit, iLoop).CascadeHiLim = CSng(sElements(14))
            goLoops(iUnit, iLoop).CascadeLoLim = CSng(sElements(15))
            goLoops(iUnit, iLoop).CascadeOffset = CSng(sElements(16))
            goLoops(iUnit, iLoop).ControlMode = CInt(sElements(17))
            goLoops(iUnit, iLoop).DeadBand = CSng(sElements(18))
            goLoops(iUnit, iLoop).DGain = CSng(sElements(19))
            goLoops(iUnit, iLoop).EnableCalibration = CBool(sElements(20))
            goLoops(iUnit, iLoop).IGain = CSng(sElements(21))
            goLoops(iUnit, iLoop).LoopType = CInt(sElements(26))

            goLoops(iUnit, iLoop).NormConst = CSng(sElements(27))
            goLoops(iUnit, iLoop).OutputAction = CInt(sElements(28))
            goLoops(iUnit, iLoop).OutputMult = CSng(sElements(33))
            goLoops(iUnit, iLoop).PGain = CSng(sElements(37))
            goLoops(iUnit, iLoop).Primary = CBool(sElements(38))
            goLoops(iUnit, iLoop).PWMPeriod = CInt(sElements(39))
            goLoops(iUnit, iLoop).Sensitivity = CSng(sElements(41))
            goLoops(iUnit, iLoop).SPHighLimit = CSng(sElements(42))
            goLoops(iUnit, iLoop).SPLowLimit = CSng(sElements(43))
            goLoops(iUnit, iLoop).SetPoint = CSng(sElements(2))

            goLoops(iUnit, iLoop).InputOffset = CInt(sElements(24))
            goLoops(iUnit, iLoop).CalSpanGain = CSng(sElements(10))
            goLoops(iUnit, iLoop).ZeroStandard = CSng(sElements(46))
            goLoops(iUnit, iLoop).Sensitivity = CSng(sElements(41))
            ' Only the exact value 1 selects 0-20 mA; the default 255 or any other number gives
            ' False.
            If CInt(sElements(47)) = 1 Then
                goLoops(iUnit, iLoop).mAmp0To20 = True
            Else
                goLoops(iUnit, iLoop).mAmp0To20 = False
            End If

            goLoops(iUnit, iLoop).Active = CBool(sElements(6))
            ' The format is kept in the module array beside goLoops rather than in the loop
            ' object, under the same unit and loop indexes.
            gLoopFormat(iUnit, iLoop) = CInt(sElements(48))

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-SendDBtoDLL")
            If Not (EvLogger Is Nothing) Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Errors, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub
#End Region

#Region "File Functions"
    ''' <summary>
    ''' Returns the file's text through ReadTextFile, or an empty string if any exception is raised
    ''' while checking or reading.
    ''' </summary>
    Function LoadIniFile(ByVal sFile As String) As String
        Dim sName As String = ""
        Dim sContents As String = ""


        Try
            'Check to see if file exists
            If Dir(sFile) = "" Then
                MsgBox("Cannot Load file " & sFile & ".", MsgBoxStyle.Critical, "ERROR - LoadConfigFile")
            End If

            sName = sFile
            sContents = ReadTextFile(sName)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:Module1-LoadIniFile")
            If Not (EvLogger Is Nothing) Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Errors, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            ' Ensures the caller receives an empty string after any failure.
            sContents = ""
        Finally
        End Try

        Return (sContents)
    End Function
#End Region


End Module
