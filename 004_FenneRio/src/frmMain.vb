Option Strict Off
Option Explicit On 
Imports System.Runtime.InteropServices

Public Class frmMain

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Sub SetStatus(ByVal Status As String)
        ' CrLf comes before each entry, so after ClearStatus the text starts with a blank line.
        txtStatus.Text = txtStatus.Text & vbCrLf & Status
    End Sub
    Public Sub ClearStatus()
        txtStatus.Text = ""
    End Sub
    ''' <summary>
    ''' This private copy shadows the module's RebootComputer inside the form and behaves the same.
    ''' </summary>
    Private Sub RebootComputer()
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

    ''' <summary>
    ''' Same rules as the module version. A 41-byte buffer fits up to 19 characters plus the
    ''' terminator.
    ''' </summary>
    Private Sub BuildUnicodeArray(ByVal Str As String, ByRef OutArray() As Byte)
        Dim i As Integer
        Dim StrLen As Integer

        'Bringing this to a paged pool buffer would be cleaner, but
        'just set up a limited array for now
        StrLen = Len(Str)
        If UBound(OutArray) < (StrLen * 2 + 1) Then

            MsgBox("Cannot fit string in buffer")
            Exit Sub

        End If
        For i = 0 To StrLen - 1

            OutArray(i * 2) = Asc(Mid(Str, i + 1, 1))
            OutArray(i * 2 + 1) = 0

        Next i

        'Insert the terminator
        OutArray(StrLen * 2) = 0
        OutArray(StrLen * 2 + 1) = 0
    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
    '''''Activated - Let's get going.
    Private Sub frmMain_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Activated can fire again whenever the form regains focus, but the timer, which fires
        ' after 2000 ms, is armed only on the first activation.
        Static bArmed As Boolean
        If Not bArmed Then
            bArmed = True
            Timer1.Enabled = True
        End If
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim UnicodeDiskPath(40) As Byte
        Dim DiskPath As String
        Dim hEWFDevice As Integer
        ' Disabled first so the tick does not fire again during the long blocking work.
        Timer1.Enabled = False

        ClearStatus()

        SetStatus("Copying files...")
        ' The copy runs on the UI thread, so without Refresh the status text would not repaint.
        Refresh()
        CopyFiles()
        Refresh()
        'Commit!
        DiskPath = "\\.\C:"
        BuildUnicodeArray(DiskPath, UnicodeDiskPath)

        'Grab a handle to the configuration manager or to the drive depending
        'on what you're parsing.
        hEWFDevice = EwfMgrOpenProtected(UnicodeDiskPath)

        ' On failure the form stays open with no reboot, and the timer stays off.
        If hEWFDevice = INVALID_HANDLE_VALUE Then
            MsgBox("EwfMgrOpenProtected failed - make sure volume exists.")
            System.IO.Directory.Delete(WRITEDRIVE & "UPDATE\", True)
        Else
            Dim bRes As Boolean
            bRes = EwfMgrCommit(hEWFDevice)

            If bRes = False Then
                MsgBox("EwfMgrCommit failed")
                bRes = EwfMgrClose(hEWFDevice)
                Exit Sub
            End If
            System.IO.Directory.Delete(WRITEDRIVE & "UPDATE\", True)

            bRes = EwfMgrClose(hEWFDevice)

            SetStatus("Update Complete - System will Reboot.")
            Refresh()
            ' This blocks until the user confirms, so the reboot waits for that.
            MsgBox("QUAVOVEX Software Update is complete.  The system will reboot to save all changes.", , "Software Update Complete.")


            Call RebootComputer()
            End
        End If



    End Sub
End Class
