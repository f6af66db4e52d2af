' Main chooses a path from the result of CheckTSCalibration. A result of 0 (marker file present)
' launches the configured startup program or the loader form. A negative result shows the
' calibration notice and exits. A result of 1 (calibration just run) commits or enables protection
' and reboots. Whether the C: volume is under the Enhanced Write Filter is read once into
' EWFProtected, and that snapshot decides between committing the overlay and enabling the filter.
' Each EWF helper builds a null-terminated UTF-16 volume path, opens a handle, does one operation
' and closes the handle.
Imports DORVONIA.RalmeVo
Imports System.IO
Imports System.Runtime.InteropServices
Namespace Global.DalneNex

''' <summary>
''' Boot sequence: optional one-time script, write-filter check and touchscreen calibration. Then it
''' runs a program from C:\DORVONIA or the loader form, and finally commits or enables protection and
''' reboots.
''' </summary>
Module Startup

    ' ***********************************************************************************************
    ' ***** 6-17-09 Add ability to execute separate dorvonia startup program
    ' ***********************************************************************************************
    Public Const WRITEDRIVE = "D:\"
    ''' <summary>
    ''' Used as the working directory for the one-time script.
    ''' </summary>
    Public Const READDRIVE = "C:\"
    Public Const ACTIVEDIR = "ACTIVE\"
    Public Const DORVONIA = "DORVONIA\"

    ' UI Parameters
    Public Const EWX_SHUTDOWN = 1
    Public Const EWX_REBOOT = 2
    Public Const EWX_FORCE = 4
    Public Const EWX_POWEROFF As Long = 8&
    Public Const TOKEN_ADJUST_PRIVILEGES = &H20
    Public Const TOKEN_QUERY = &H8
    Public Const SE_PRIVILEGE_ENABLED = &H2


    Public Const SW_SHOWNORMAL = 1
    Public Const INVALID_HANDLE_VALUE = -1

    Public Const SPI_SCREENSAVEACTIVE = 17
    Public Const SPI_SCREENSAVETIMEOUT = 15
    Public Const SPIF_SENDCHANGE = &H2
    Public Const SPIF_UPDATEINIFILE = &H1


    ''' <summary>
    ''' Set once at the start of Main, before any EWF change. Later branches read this snapshot, so
    ''' after EnableEWF it still holds the state found at boot.
    ''' </summary>
    Dim EWFProtected As Boolean

    Declare Function GetDriveType Lib "kernel32" Alias "GetDriveTypeA" (ByVal nDrive As String) As Integer

    <DllImport("user32.dll", EntryPoint:="MessageBoxW")> _
    Public Function MessageBoxW(ByVal hWnd As Integer, ByVal Text() As Byte, ByVal Caption() As Byte, ByVal Flags As Integer) As Integer
    End Function

    <DllImport("User32.dll", EntryPoint:="ExitWindowsEx")> _
    Public Function ExitWindowsEx(ByVal Flags As Integer, ByVal Reason As Integer) As Boolean
    End Function

    <DllImport("Advapi32.dll", EntryPoint:="OpenProcessToken")> _
    Public Function OpenProcessToken(ByVal ProcHandle As Integer, ByVal DesiredAccess As Integer, ByRef TokenHandle As Integer) As Boolean
    End Function

    <DllImport("Advapi32.dll", EntryPoint:="AdjustTokenPrivileges")> _
    Public Function AdjustTokenPrivileges(ByVal TokenHandle As Integer, ByVal DisableAll As Integer, _
        ByRef NewState As TOKEN_PRIVILEGES, ByVal Bufferlen As Integer, _
        ByVal PrevState As Integer, ByVal ReturnLen As Integer) As Boolean
    End Function

    <DllImport("Advapi32.dll", EntryPoint:="LookupPrivilegeValue")> _
    Public Function LookupPrivilegeValue(ByVal SystemName As String, ByVal Name As String, _
        ByRef PLuid As LUID) As Boolean
    End Function

    <DllImport("Kernel32.dll", EntryPoint:="CloseHandle")> _
    Public Function CloseHandle(ByVal handle As Integer) As Boolean
    End Function

    <DllImport("Kernel32.dll", EntryPoint:="GetCurrentProcess")> _
    Public Function GetCurrentProcess() As Integer
    End Function

    <DllImport("Kernel32.dll", EntryPoint:="SetComputerName")> _
    Public Function SetComputerName(ByVal NewName As String) As Boolean
    End Function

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
    ''' Takes the null-terminated UTF-16 bytes built by BuildUnicodeArray; callers treat a return of
    ''' -1 as an invalid handle.
    ''' </summary>
    <DllImport("ewfapi.dll", EntryPoint:="EwfMgrOpenProtected")> _
    Public Function EwfMgrOpenProtected(ByVal Volume() As Byte) As Integer
    End Function

    <DllImport("ewfapi.dll", EntryPoint:="EwfMgrClose")> _
    Public Function EwfMgrClose(ByVal hDevice As Integer) As Boolean
    End Function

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
    ''' Returns a pointer to the volume configuration block; IsEWFEnabled reads its first two 32-bit
    ''' fields and then frees it.
    ''' </summary>
    <DllImport("ewfapi.dll", EntryPoint:="EwfMgrGetProtectedVolumeConfig")> _
    Public Function EwfMgrGetProtectedVolumeConfig(ByVal hDevice As Integer) As IntPtr
    End Function

    <DllImport("user32.dll", EntryPoint:="SystemParametersInfo")> _
    Public Function SystemParametersInfo(ByVal Action As Integer, ByVal Param As Integer, ByVal pVoid As Integer, ByVal fWinIni As Integer) As Boolean
    End Function


    ''' <summary>
    ''' Every path through Main either exits with End or asks for a reboot, so nothing after a
    ''' branch's End runs for that branch.
    ''' </summary>
    Sub Main()

        Dim tempres As Integer


        ' If it exists on the read only drive, run it so we rem out the call to it when it runs
        If File.Exists("C:\run_once.txt") Then
            ' ShellExecute does not wait for the script, so it runs alongside the rest of the boot
            ' sequence; its result is not checked.
            tempres = ShellExecute(0, "open", "C:\run_once.cmd", "", READDRIVE, 1)
        End If

        EWFProtected = IsEWFEnabled()

        Dim res As Integer

        ' 0 means calibration was already done and goes to the startup block below. A negative
        ' value shows the error notice. 1 skips both blocks and reaches the commit-and-reboot
        ' logic at the end.
        res = CheckTSCalibration()

        If res = 0 Then
            ' We displayed touchscreen calibration, check if we have any other jobs to do
            Try
                If File.Exists("C:\DORVONIA\Startup.txt") Then
                    ' Without protection at boot, the filter is enabled and a reboot requested, so
                    ' the startup program is meant to run under protection on a later boot.
                    If Not EWFProtected Then
                        If Not EnableEWF() Then MsgBox("Enable EWF failed")
                        MsgBox("In RPCLoader EWF was not enabled - rebooting to enable EWF")
                        RebootComputer()
                    End If
                    Dim sr1 As New StreamReader("C:\DORVONIA\Startup.txt")
                    ' Only the first line is used, as a file name under C:\dorvonia\; e.g.
                    ' "app.exe" opens C:\dorvonia\app.exe.
                    Dim tempdirpath As String = sr1.ReadLine
                    sr1.Close()
                    ' Opens the file with its associated program and returns at once; Main then
                    ' reaches End and exits.
                    res = ShellExecute(0, "open", "C:\dorvonia\" + tempdirpath, "", "C:\dorvonia\", 1)
                Else
                    MsgBox("No startup file found.", , "RPCLoader")
                    ' Only a True result from the loader form leads to saving state and rebooting;
                    ' False falls through to End with no reboot.
                    If LoadPrograms() Then
                        If EWFProtected Then
                            CommitChanges()
                        Else
                            If Not EnableEWF() Then MsgBox("Enable EWF failed")
                        End If
                        RebootComputer()
                    End If
                End If
            Catch e As Exception
                MsgBox("Startup Error: " + e.ToString)
            End Try
            End
        End If

        ' Enables the filter for the next boot if it was off, ignoring the result. The notice
        ' stays until a click, and Main then exits without rebooting.
        If res < 0 Then
            ' It failed, show calibration error and then reboot
            If Not EWFProtected Then EnableEWF()
            Dim CalFailed As New CalError
            CalFailed.ShowDialog()
            End
        End If


        ' Reached only when calibration has just run (res = 1). Both branches persist the change,
        ' by committing the overlay or by enabling the filter, and then reboot.
        If File.Exists("C:\DORVONIA\Startup.txt") Then
            MsgBox("The system will reboot to commit the calibration changes.")
            If EWFProtected Then
                CommitChanges()
            Else
                If Not EnableEWF() Then MsgBox("Enable EWF failed")
            End If
            RebootComputer()
        Else
            If LoadPrograms() Then
                If EWFProtected Then
                    CommitChanges()
                Else
                    If Not EnableEWF() Then MsgBox("Enable EWF failed")
                End If
                RebootComputer()
            End If
        End If
        End
    End Sub

    ''' <summary>
    ''' Shows frmMain modally. Its ExitCode, converted to Boolean, tells Main whether to persist and
    ''' reboot.
    ''' </summary>
    Function LoadPrograms() As Boolean
        Dim QUAVOVEXForm As New frmMain
        QUAVOVEXForm.ShowDialog()
        Return QUAVOVEXForm.ExitCode
    End Function

    ''' <summary>
    ''' The marker file on D:\ACTIVE decides whether calibration is needed. It is written only after
    ''' the calibration tool has exited, so a failed or interrupted run repeats on the next boot.
    ''' </summary>
    Function CheckTSCalibration() As Integer

        ' Returns 1 if calibration was run now
        ' 0 if it was previously done
        ' -1 if there was an error

        Try
            If File.Exists("D:\ACTIVE\TSCalDone.txt") Then Return 0
        Catch ex As Exception
            MsgBox("CheckTS Error: " + ex.ToString)
            Return -1
        End Try

        ' frmCalWait shows its texts through RM, which frmMain makes only after this: made here in the
        ' language of the main settings, as frmMain makes it.
        FillMainIni()
        MakeResMgr()

        Dim TSDone As Boolean = False
        Dim CalWait As frmCalWait
        ' Keeps showing the wait form until its WaitCount ends at 120 or less. For example, a
        ' count of 121 shows the error notice and opens a fresh wait form.
        While Not TSDone
            CalWait = New frmCalWait
            CalWait.ShowDialog()
            If CalWait.WaitCount > 120 Then  ' Calibration did not occur
                Dim CalFailed As New CalError
                CalFailed.ShowDialog()
                CalFailed.Dispose()
                CalWait.Dispose()
                CalWait = Nothing
            Else
                TSDone = True
                CalWait.Dispose()
                CalWait = Nothing
            End If
        End While

        ' Execute touchscreen calibration
        If IsUSBDevicePresent("TouchKit") Then
            Try
                ' Wait = True with timeout -1 blocks until the calibration tool exits, so the
                ' marker below is written only after calibration finishes.
                Shell("C:\Windows\System32\xAuto4PtsCal.exe", AppWinStyle.NormalFocus, True, -1)
            Catch ex As Exception
                MsgBox("Error in TouchKit Cal: " + ex.ToString)
                Return -1
            End Try
        Else
            Try
                Shell("C:\Program Files\EloTouchSystems\EloVa.exe", AppWinStyle.NormalFocus, True, -1)
            Catch ex As Exception
                MsgBox("Error in ELO Cal: " + ex.ToString)
                Return -1
            End Try
        End If

        ' Create a file denoting we are finished
        Try
            Dim CreatedFile As StreamWriter = File.CreateText("D:\ACTIVE\TSCalDone.txt")
            CreatedFile.Write("TouchScreen has been calibrated.")
            CreatedFile.Close()
            Return 1
        Catch ex As Exception
            MsgBox("Error in EWF Commit: " + ex.ToString)
            Return -1
        End Try

    End Function

    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure LUID
        Dim LowPart As Integer
        Dim HighPart As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure LUID_AND_ATTRIBUTES
        Dim theLuid As LUID
        Dim Attributes As Integer
    End Structure

    ''' <summary>
    ''' Holds one LUID and its attributes inline instead of an array, so it can carry only a single
    ''' privilege, matching PrivilegeCount = 1.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure TOKEN_PRIVILEGES
        Dim PrivilegeCount As Integer
        Dim theLuid As LUID
        Dim Attributes As Integer
    End Structure

    ''' <summary>
    ''' Returns 0 when the commit succeeds and -1 otherwise; the callers in Main ignore the value.
    ''' The handle is closed whether or not the commit succeeds.
    ''' </summary>
    Private Function CommitChanges() As Integer

        Dim tempresult As Boolean

        Dim DriveStr As String = "\\.\C:"
        ' 41 bytes (indices 0–40). "\\.\C:" has 6 characters and needs indices up to 13 (12 bytes
        ' plus a 2-byte terminator), so it fits.
        Dim ConvStr(40) As Byte

        ' First we have to call EwfMgrOpenProtected to get a handle to work with
        BuildUnicodeArray(DriveStr, ConvStr)
        Dim hEwfDevice As Integer = EwfMgrOpenProtected(ConvStr)
        If hEwfDevice = -1 Then
            MsgBox("EwfMgrOpenProtected failed - make sure volume exists.")
            Return -1
        End If
        Dim ResultVal As Integer
        If EwfMgrCommit(hEwfDevice) Then
            ResultVal = 0
        Else
            MsgBox("EWF Commit Failed.")
            ResultVal = -1
        End If
        'Now we need to do an EwfMgrClose to close the handle
        tempresult = EwfMgrClose(hEwfDevice)
        Return ResultVal

    End Function

    ''' <summary>
    ''' Writes each character as its Asc code in the low byte and 0 in the high byte, so only
    ''' characters whose code fits one byte are encoded correctly. For example, "C:" becomes 43 00
    ''' 3A 00 00 00 in hex.
    ''' </summary>
    Public Sub BuildUnicodeArray(ByVal Str As String, ByRef OutArray() As Byte)
        ' Will convert a string to widechar, lsb followed by msb, null terminated
        ' in the passed in array
        Dim SLen, i As Integer
        SLen = Len(Str)
        ' The last index written is SLen*2+1, so the buffer's upper bound must reach it; if it
        ' does not, the array is left unchanged.
        If UBound(OutArray) < SLen * 2 + 1 Then
            MsgBox("Cannot fit string in buffer")
            Exit Sub
        End If

        For i = 0 To SLen - 1
            OutArray(i * 2) = Asc(Mid(Str, i + 1, 1))
            OutArray((i * 2) + 1) = 0
        Next
        OutArray(SLen * 2) = 0
        OutArray((SLen * 2) + 1) = 0
    End Sub

    ''' <summary>
    ''' Enables SeShutdownPrivilege on the process token before calling ExitWindowsEx, which needs
    ''' that privilege. EWX_FORCE closes applications without prompting. Each failed step shows a
    ''' message and returns without restarting.
    ''' </summary>
    Public Sub RebootComputer(Optional ByVal Shutdown As Boolean = False)

        Dim CompProcHandle As Integer = GetCurrentProcess()
        Dim TokenHandle As Integer
        Dim retVal As Boolean
        retVal = OpenProcessToken(CompProcHandle, TOKEN_QUERY Or TOKEN_ADJUST_PRIVILEGES, TokenHandle)
        If Not retVal Then
            MsgBox("OpenProcessToken failed.")
            retVal = CloseHandle(CompProcHandle)
            Exit Sub
        End If
        Dim LuidVal As LUID
        retVal = LookupPrivilegeValue("", "SeShutdownPrivilege", LuidVal)
        If Not retVal Then
            MsgBox("LookupPrivilege failed.")
            retVal = CloseHandle(TokenHandle)
            retVal = CloseHandle(CompProcHandle)
            Exit Sub
        End If
        Dim TokenPrivs As TOKEN_PRIVILEGES
        TokenPrivs.PrivilegeCount = 1
        TokenPrivs.theLuid = LuidVal
        TokenPrivs.Attributes = SE_PRIVILEGE_ENABLED
        ' A buffer length of 0 and null pointers for the previous state mean the old privilege
        ' state is not returned.
        retVal = AdjustTokenPrivileges(TokenHandle, 0, TokenPrivs, 0, 0, 0)
        If Not retVal Then
            MsgBox("Adjust Privileges failed.")
            retVal = CloseHandle(TokenHandle)
            retVal = CloseHandle(CompProcHandle)
            Exit Sub
        End If
        If Shutdown Then
            retVal = ExitWindowsEx(EWX_SHUTDOWN Or EWX_FORCE Or EWX_POWEROFF, 0)
        Else
            retVal = ExitWindowsEx(EWX_REBOOT Or EWX_FORCE, 0)
        End If
        If Not retVal Then MsgBox("Reboot failed")

    End Sub

    ''' <summary>
    ''' Walks each USB controller-to-device association in WMI. For each one it looks up the
    ''' dependent device as a Win32_PnPEntity and does a case-insensitive substring match of Name
    ''' against the device's name, description and manufacturer. Returns True on the first match.
    ''' </summary>
    Private Function IsUSBDevicePresent(ByVal Name As String) As Boolean

        ' Name should be part of the name or description of the device (TouchKit)
        Using mos As New System.Management.ManagementObjectSearcher("Select * from Win32_USBControllerDevice")
        Using moc As System.Management.ManagementObjectCollection = mos.Get

        Dim mo As System.Management.ManagementObject
        Dim UsbMO As System.Management.ManagementObject
        For Each mo In moc
            Dim USBdependent As String = mo.Item("Dependent").ToString.Replace("""", "")
            ' Keeps the text after the first "=" of the reference path with quotes removed; for
            ' example, Win32_PnPEntity.DeviceID="X" yields X, which is then used in the WQL query.
            Dim USBDeviceID As String = USBdependent.Substring(USBdependent.IndexOf("=") + 1)

            Using USBMOS As New System.Management.ManagementObjectSearcher("Select * From Win32_PnPEntity Where DeviceID = '" & USBDeviceID & "'")
            Using USBMoc As System.Management.ManagementObjectCollection = USBMOS.Get
            For Each UsbMO In USBMoc
                If InStr(UCase(CStr(UsbMO.Item("Name"))), UCase(Name)) > 0 Then
                    Return True
                End If
                If InStr(UCase(CStr(UsbMO.Item("Description"))), UCase(Name)) > 0 Then
                    Return True
                End If
                If InStr(UCase(CStr(UsbMO.Item("Manufacturer"))), UCase(Name)) > 0 Then
                    Return True
                End If
            Next
            End Using
            End Using

        Next
        End Using
        End Using
        Return False
    End Function

    ''' <summary>
    ''' Opens the C: protected volume, enables the filter and closes the handle. Callers in Main
    ''' follow it with a reboot. Any failure shows a message and returns False.
    ''' </summary>
    Private Function EnableEWF() As Boolean

        Dim tempresult As Boolean

        Try
            Dim DriveStr As String = "\\.\C:"
            Dim ConvStr(40) As Byte

            ' First we have to call EwfMgrOpenProtected to get a handle to work with
            BuildUnicodeArray(DriveStr, ConvStr)
            Dim hEwfDevice As Integer = EwfMgrOpenProtected(ConvStr)
            If hEwfDevice = -1 Then
                MsgBox("EwfMgrOpenProtected failed - make sure volume exists.")
                Return False
            End If
            tempresult = EwfMgrEnable(hEwfDevice)
            If Not tempresult Then
                MsgBox("EwfMgrEnable failed")
                tempresult = EwfMgrClose(hEwfDevice)
                Return False
            End If
            'Now we need to do an EwfMgrClose to close the handle
            tempresult = EwfMgrClose(hEwfDevice)

            Return True
        Catch e As Exception
            MsgBox(e.ToString)
            Return False
        End Try

    End Function

    Private Function DisableEWF() As Boolean
        Dim tempresult As Boolean

        Try
            Dim DriveStr As String = "\\.\C:"
            Dim ConvStr(40) As Byte

            ' First we have to call EwfMgrOpenProtected to get a handle to work with
            BuildUnicodeArray(DriveStr, ConvStr)
            Dim hEwfDevice As Integer = EwfMgrOpenProtected(ConvStr)
            If hEwfDevice = -1 Then
                MsgBox("EwfMgrOpenProtected failed - make sure volume exists.")
                Return False
            End If
            ' fCommit = False disables the filter without first committing the overlay.
            tempresult = EwfMgrDisable(hEwfDevice, False)
            If Not tempresult Then
                MsgBox("EwfMgrDisable failed")
                tempresult = EwfMgrClose(hEwfDevice)
                Return False
            End If
            'Now we need to do an EwfMgrClose to close the handle
            tempresult = EwfMgrClose(hEwfDevice)

            Return True
        Catch e As Exception
            MsgBox(e.ToString)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Returns False only when the configuration is read and its second field is nonzero; in the
    ''' EWF configuration, that second field is the state, where 0 means enabled. An invalid handle,
    ''' a null configuration or an exception all return True, so Main then commits instead of
    ''' enabling.
    ''' </summary>
    Public Function IsEWFEnabled() As Boolean

        Dim ConfigInts(4) As Integer
        Dim boolresult As Boolean
        Dim configPtr As IntPtr
        Try
            Dim DriveStr As String = "\\.\C:"
            Dim ConvStr(40) As Byte
            ' First we have to call EwfMgrOpenProtected to get a handle to work with
            BuildUnicodeArray(DriveStr, ConvStr)
            Dim hEwfDevice As Integer = EwfMgrOpenProtected(ConvStr)
            If hEwfDevice = -1 Then
                MsgBox("In RPCLoader EwfMgrOpenProtected returned an invalid handle.")
                Return True
            End If
            configPtr = EwfMgrGetProtectedVolumeConfig(hEwfDevice)
            If configPtr.ToInt32 = 0 Then
                boolresult = EwfMgrClose(hEwfDevice)
                Return True
            End If
            ' Copies only the first two 32-bit fields of the configuration, the type and the
            ' state, into the array.
            Runtime.InteropServices.Marshal.Copy(configPtr, ConfigInts, 0, 2)
            ' Releases the block returned by EwfMgrGetProtectedVolumeConfig once its fields have
            ' been copied.
            Runtime.InteropServices.Marshal.FreeHGlobal(configPtr)
            If ConfigInts(1) = 0 Then
                boolresult = EwfMgrClose(hEwfDevice)
                Return True
            End If
            'Now we need to do an EwfMgrClose to close the handle
            boolresult = EwfMgrClose(hEwfDevice)

            Return False
        Catch e As Exception
            MsgBox("Get EWF Status Error: " + e.ToString)
            Return True
        End Try

    End Function

End Module

End Namespace
