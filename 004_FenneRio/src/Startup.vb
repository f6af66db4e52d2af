Option Strict Off
Option Explicit On 
Imports System.Runtime.InteropServices

Module Startup

    ''' <summary>
    ''' Pack:=1 keeps these layouts free of padding, so they match the Win32 structures. LUID is 4+4
    ''' = 8 bytes, and TOKEN_PRIVILEGES is 4+8+4 = 16 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Structure LUID
        Dim LowPart As Integer
        Dim HighPart As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Structure LUID_AND_ATTRIBUTES
        Dim theLuid As LUID
        Dim Attributes As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Structure TOKEN_PRIVILEGES
        ''' <summary>
        ''' This holds one privilege entry inline rather than an array, so PrivilegeCount must stay
        ''' 1.
        ''' </summary>
        Dim PrivilegeCount As Integer
        Dim theLuid As LUID
        Dim Attributes As Integer
    End Structure

    ''' <summary>
    ''' Handles are passed as 32-bit Integer, which matches pointer size only in a 32-bit process.
    ''' </summary>
    Public Declare Function ExitWindowsEx Lib "User32.dll" (ByVal Flags As Integer, ByVal Reason As Integer) As Boolean
    Public Declare Function OpenProcessToken Lib "Advapi32.dll" (ByVal ProcHandle As Integer, ByVal DesiredAccess As Integer, ByRef TokenHandle As Integer) As Boolean
    Public Declare Function AdjustTokenPrivileges Lib "Advapi32.dll" (ByVal TokenHandle As Integer, ByVal DisableAll As Integer, ByRef NewState As TOKEN_PRIVILEGES, ByVal Bufferlen As Integer, ByVal PrevState As Integer, ByVal ReturnLen As Integer) As Boolean
    Public Declare Function LookupPrivilegeValue Lib "Advapi32.dll" (ByVal SystemName As String, ByVal Name As String, ByRef PLuid As LUID) As Boolean
    Public Declare Function CloseHandle Lib "Kernel32.dll" (ByVal handle As Integer) As Boolean
    Public Declare Function GetCurrentProcess Lib "Kernel32.dll" () As Integer
    Public Declare Function ShellExecute Lib "Shell32.dll" (ByVal WndHandle As Integer, ByVal Operation As String, ByVal File As String, ByVal Params As String, ByVal Directory As String, ByVal Show As Integer) As Integer

    ''' <summary>
    ''' The volume name goes in as a raw byte array, so it must already be a null-terminated UTF-16
    ''' buffer built by BuildUnicodeArray.
    ''' </summary>
    Public Declare Function EwfMgrOpenProtected Lib "ewfapi.dll" (ByVal Volume() As Byte) As Integer
    Public Declare Function EwfMgrClose Lib "ewfapi.dll" (ByVal hDevice As Integer) As Boolean
    Public Declare Function EwfMgrDisable Lib "ewfapi.dll" (ByVal hDevice As Integer, ByVal fCommit As Boolean) As Boolean
    Public Declare Function EwfMgrEnable Lib "ewfapi.dll" (ByVal hDevice As Integer) As Boolean
    Public Declare Function EwfMgrCommit Lib "ewfapi.dll" (ByVal hDevice As Integer) As Boolean
    Public Declare Function MessageBoxW Lib "user32.dll" (ByVal hWnd As Integer, ByVal Text() As Byte, ByVal Caption() As Byte, ByVal Flags As Integer) As Integer

    ''' <summary>
    ''' Paths are built by plain concatenation, so both values must end in a backslash.
    ''' </summary>
    Public WRITEDRIVE As String = "D:\"
    Public READDRIVE As String = "C:\"

    ''' <summary>
    ''' EWX_REBOOT Or EWX_FORCE = 6, a reboot that does not wait for other applications to close.
    ''' </summary>
    Public Const EWX_REBOOT = 2
    Public Const EWX_FORCE = 4

    ''' <summary>
    ''' 0x20 Or 0x8 = 0x28, the token access needed both to adjust and to query privileges.
    ''' </summary>
    Public Const TOKEN_ADJUST_PRIVILEGES = &H20
    Public Const TOKEN_QUERY = &H8
    Public Const SE_PRIVILEGE_ENABLED = 2

    Public Const INVALID_HANDLE_VALUE = -1

    Public Const SW_SHOWNORMAL = 1

    Public Sub Main()
        Dim sProcessList() As Process
        ' The name has no ".exe". This polls once a second with no time limit until no matching
        ' process is left.
        sProcessList = Process.GetProcessesByName("DORVONIA")
        While (sProcessList.GetLength(0) > 0)
            System.Threading.Thread.Sleep(1000)
            sProcessList = Nothing
            sProcessList = Process.GetProcessesByName("DORVONIA")
        End While
        ' The UPDATE folder on the write drive is the only sign that an update is pending.
        If (System.IO.Directory.Exists(WRITEDRIVE & "UPDATE")) Then
            System.Threading.Thread.Sleep(2000)
            DoUpdate()
        Else

            Dim iChild As Integer
            ' The working directory is the application folder, so relative paths inside the
            ' application resolve there.
            iChild = ShellExecute(0, "open", "C:\dorvonia\dorvonia.exe", "", "C:\dorvonia\", SW_SHOWNORMAL)
        End If
        End
    End Sub

    ''' <summary>
    ''' Enables SeShutdownPrivilege on this process token and then forces a reboot. Any failure
    ''' shows a message box and returns without rebooting.
    ''' </summary>
    Public Sub RebootComputer()
        Dim bResult As Boolean
        Dim lProcHandle As Integer
        Dim lTokenHandle As Integer
        Dim lLUID As LUID
        Dim lLength As Integer
        Dim lPrevProcToken As TOKEN_PRIVILEGES
        Dim tp As TOKEN_PRIVILEGES
        'Get the power off privilege for the calling process
        'Get constants for reboot privilege API calls
        lProcHandle = GetCurrentProcess()

        'get the current process' handle
        bResult = OpenProcessToken(lProcHandle, TOKEN_ADJUST_PRIVILEGES Or TOKEN_QUERY, lTokenHandle)

        If bResult = False Then
            'call the API to get the process

            MsgBox("OpenProcessToken failed.")

            bResult = CloseHandle(lProcHandle)

            'close the process
        Else
            bResult = LookupPrivilegeValue("", "SeShutdownPrivilege", lLUID)

            'call the API to get the shutdown PrivilegeCount
            'value from the system into a structure

            If bResult = False Then

                MsgBox("LookupPrivilege failed.")

                bResult = CloseHandle(lTokenHandle)
                bResult = CloseHandle(lProcHandle)   'close the process

            Else

                tp.PrivilegeCount = 1
                tp.theLuid = lLUID
                tp.Attributes = SE_PRIVILEGE_ENABLED

                ' DisableAll False changes only the listed privilege. Zero buffer length and
                ' pointers mean the previous state is not returned.
                bResult = AdjustTokenPrivileges(lTokenHandle, False, tp, 0, 0, 0)

                If bResult = False Then
                    MsgBox("Adjust Privileges failed.")

                    bResult = CloseHandle(lTokenHandle)
                    bResult = CloseHandle(lProcHandle)           'close the process

                Else

                    bResult = ExitWindowsEx(EWX_REBOOT Or EWX_FORCE, 0)


                    If bResult = False Then MsgBox("Reboot failed")

                End If

            End If

        End If
    End Sub

    '''''DoUpdate - Copies the files in D:\UPDATE sub directories to their places.
    Public Sub DoUpdate()
        ' Bounds 0 to 40 give 41 bytes. "\\.\C:" needs 6*2+2 = 14.
        Dim UnicodeDiskPath(40) As Byte
        Dim DiskPath As String
        Dim hEWFDevice As Integer
        Dim bRes As Boolean

        'Run the update
        CopyFiles()

        'Commit!
        DiskPath = "\\.\C:"
        ' Only C: is committed. Without the commit, files copied to READDRIVE are lost when the
        ' write filter overlay is discarded at reboot.
        BuildUnicodeArray(DiskPath, UnicodeDiskPath)

        'Grab a handle to the configuration manager or to the drive depending
        'on what you're parsing.
        hEWFDevice = EwfMgrOpenProtected(UnicodeDiskPath)

        ' Here DoUpdate returns without a reboot, and Main ends without starting the control
        ' application. With no write filter on C: the copies already stand, so UPDATE goes.
        If hEWFDevice = INVALID_HANDLE_VALUE Then
            MsgBox("EwfMgrOpenProtected failed - make sure volume exists.")
            System.IO.Directory.Delete(WRITEDRIVE & "UPDATE\", True)
        Else
            bRes = EwfMgrCommit(hEWFDevice)

            ' A failed commit is only reported. The reboot still goes ahead.
            If bRes = False Then
                MsgBox("EwfMgrCommit failed")
            Else
                ' Removing UPDATE after a successful commit keeps the next start from running the
                ' update again. If this throws, there is no reboot.
                System.IO.Directory.Delete(WRITEDRIVE & "UPDATE\", True)
            End If

            bRes = EwfMgrClose(hEWFDevice)

            Call RebootComputer()
            End
        End If
    End Sub

    ''' BuildUnicodeArray
    '''
    ''' DESCRIPTION --- Creates Null Terminated Unicode Array
    '''
    ''' INPUT
    '''   Str - String to Convert
    ''' OUTPUT
    '''   OutArray - Fixed Array Large Enough to hold the Str
    Public Sub BuildUnicodeArray(ByVal Str As String, ByRef OutArray() As Byte)
        Dim i As Integer
        Dim StrLen As Integer

        'Bringing this to a paged pool buffer would be cleaner, but
        'just set up a limited array for now
        StrLen = Len(Str)
        ' The string needs StrLen*2+2 bytes, so UBound must be at least StrLen*2+1. If not, the
        ' buffer is left as it was.
        If UBound(OutArray) < (StrLen * 2 + 1) Then

            MsgBox("Cannot fit string in buffer")
            Exit Sub

        End If
        ' Each character becomes its Asc value plus a zero byte, which is UTF-16LE only for ASCII.
        ' For example, "C:" gives 43 00 3A 00 00 00.
        For i = 0 To StrLen - 1

            OutArray(i * 2) = Asc(Mid(Str, i + 1, 1))
            OutArray(i * 2 + 1) = 0

        Next i

        'Insert the terminator
        OutArray(StrLen * 2) = 0
        OutArray(StrLen * 2 + 1) = 0
    End Sub

    Public Sub CopyFiles()
        ' DRIVE_C maps onto READDRIVE and DRIVE_D onto WRITEDRIVE. Either one may be absent.
        If (System.IO.Directory.Exists(WRITEDRIVE & "UPDATE\DRIVE_C\")) Then
            CopyFilesRecursive(WRITEDRIVE & "UPDATE\DRIVE_C\", READDRIVE)
        End If
        If (System.IO.Directory.Exists(WRITEDRIVE & "UPDATE\DRIVE_D\")) Then
            CopyFilesRecursive(WRITEDRIVE & "UPDATE\DRIVE_D\", WRITEDRIVE)
        End If
    End Sub

    Private Sub CopyFilesRecursive( _
        ByVal sSourcePath As String, ByVal sDestPath As String)
        ' Copy the files.
        Dim sFiles() As String = System.IO.Directory.GetFiles(sSourcePath)
        Dim iCount As Integer
        Dim sFilename As String
        Dim sDirname As String
        Dim bDelete As Boolean
        If sFiles.GetLength(0) > 0 Then
            For iCount = 0 To sFiles.GetUpperBound(0)
                ' The name is the last part of the returned path. For example,
                ' "D:\UPDATE\DRIVE_C\a.dll" gives "a.dll".
                sFilename = System.IO.Path.GetFileName(sFiles(iCount))
                If UCase(sFilename) = "FENNERIO.EXE" Then
                    Dim iNum As Integer = 1
                    Dim sFileTemp As String = "FENNERIO1.EXE"
                    ' Deletes FENNERIO1.EXE, FENNERIO2.EXE and so on, stopping at the first
                    ' missing number.
                    While (System.IO.File.Exists(sDestPath + sFileTemp))
                        System.IO.File.Delete(sDestPath + sFileTemp)
                        iNum = iNum + 1
                        sFileTemp = "FENNERIO" & iNum & ".EXE"
                    End While
                    If (System.IO.File.Exists(sDestPath & sFilename)) Then
                        System.IO.File.Move(sDestPath & sFilename, sDestPath & sFileTemp)
                    End If
                End If
                ' A leading "-" marks a deletion: "-old.dll" removes the target old.dll and copies
                ' nothing.
                If (Left(sFilename, 1) = "-") Then
                    sFilename = Right(sFilename, Len(sFilename) - 1)
                    bDelete = True
                Else
                    bDelete = False
                End If
                ' The existing target is removed both for a replacement and for a "-" deletion.
                If (System.IO.File.Exists(sDestPath & sFilename)) Then
                    System.IO.File.Delete(sDestPath & sFilename)
                End If
                If (Not bDelete) Then
                    FileCopy(sFiles(iCount), sDestPath & sFilename)
                End If
            Next
        End If

        ' Recurse.
        sFiles = System.IO.Directory.GetDirectories(sSourcePath)
        If sFiles.GetLength(0) > 0 Then
            For iCount = 0 To sFiles.GetUpperBound(0)
                ' Appending a backslash keeps the trailing-backslash rule for the recursive call.
                ' Target directories are created but never deleted.
                sDirname = System.IO.Path.GetFileName(sFiles(iCount)) & "\"
                If (Not System.IO.Directory.Exists(sDestPath & sDirname)) Then
                    System.IO.Directory.CreateDirectory(sDestPath & sDirname)
                End If
                CopyFilesRecursive(sFiles(iCount) & "\", sDestPath + sDirname)
            Next
        End If
    End Sub
End Module
