' Restores calibration and module settings for one unit from its calibration backup into the
' active configuration. Values go to the unit's file in D:\Active\ (unit 2 uses CONTROL2.CFG) or
' to the loop database. Each restore routine loads the file text once, compares every backup value
' with the current one, and writes only the keys that differ. The module also checks through WMI
' whether a USB device matches a name, reads a board type string from the registry, and declares
' packed token-privilege structures for native calls.
Option Strict Off
Option Explicit On
Imports System.Threading.Timer
Imports System.Management
Imports System.io
Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.VisualBasic
Imports System.Runtime.InteropServices

Imports B310CTRL

Partial Module Module1

    ''' <summary>
    ''' Covers five TMFC key sets. Pass 0 uses "Ovl" and passes 1–4 use the digit, giving keys such
    ''' as TMFCOvlOffset or TMFC3CalGain.
    ''' </summary>
    Private Sub RetrieveTMFCCalBackup(ByVal Unit As Integer)
        Dim i As Integer
        Dim sFileName As String = "CONTROL" & CStr(Unit) & ".CFG"
        ' This snapshot is read once and is not refreshed after a write. That is enough here
        ' because each key is compared only once.
        Dim sIniFile As String = LoadIniFile("D:\Active\" & sFileName)
        Dim sTmfc As String
        Dim sValue As String

        For i = 0 To 4
            If i = 0 Then sTmfc = "Ovl" Else sTmfc = CStr(i)
            sValue = GetCalibrationItem(Unit, "CONTROLLER", "TMFC" & sTmfc & "Offset")
            If sValue <> GetString(sIniFile, "TMFC" & sTmfc & "Offset") Then SaveControlIniValue(Unit, "TMFC" & sTmfc & "Offset", sValue)
            sValue = GetCalibrationItem(Unit, "CONTROLLER", "TMFC" & sTmfc & "ZeroStd")
            If sValue <> GetString(sIniFile, "TMFC" & sTmfc & "ZeroStd") Then SaveControlIniValue(Unit, "TMFC" & sTmfc & "ZeroStd", sValue)
            sValue = GetCalibrationItem(Unit, "CONTROLLER", "TMFC" & sTmfc & "CalGain")
            If sValue <> GetString(sIniFile, "TMFC" & sTmfc & "CalGain") Then SaveControlIniValue(Unit, "TMFC" & sTmfc & "CalGain", sValue)
        Next

        ' Linearity is checked for being numeric only when it differs from the active file. A
        ' non-numeric backup value is replaced by "0.5" in the backup itself before being copied.
        sValue = GetCalibrationItem(Unit, "CONTROLLER", "DOAgitCascLinearity")
        If sValue <> GetString(sIniFile, "DOAgitCascLinearity") Then
            If Not IsNumeric(sValue) Then
                sValue = "0.5"
                SaveCalibrationValue(Unit, "CONTROLLER", "DOAgitCascLinearity", sValue)
            End If
            SaveControlIniValue(Unit, "DOAgitCascLinearity", sValue)
        End If
    End Sub

    ''' <summary>
    ''' Copies seven module and vessel settings. No numeric check is applied, so whatever string the
    ''' backup returns is written whenever it differs.
    ''' </summary>
    Private Sub RetrieveBF115Backup(ByVal Unit As Integer)
        Dim sFileName As String = "CONTROL" & CStr(Unit) & ".CFG"
        Dim sIniFile As String = LoadIniFile("D:\Active\" & sFileName)
        Dim sValue As String = GetCalibrationItem(Unit, "CONTROLLER", "pHDOModule")
        If sValue <> GetString(sIniFile, "pHDOModule") Then SaveControlIniValue(Unit, "pHDOModule", sValue)
        sValue = GetCalibrationItem(Unit, "CONTROLLER", "GasMixModule")
        If sValue <> GetString(sIniFile, "GasMixModule") Then SaveControlIniValue(Unit, "GasMixModule", sValue)
        sValue = GetCalibrationItem(Unit, "CONTROLLER", "TMFCModule")
        If sValue <> GetString(sIniFile, "TMFCModule") Then SaveControlIniValue(Unit, "TMFCModule", sValue)
        sValue = GetCalibrationItem(Unit, "CONTROLLER", "FoamModule")
        If sValue <> GetString(sIniFile, "FoamModule") Then SaveControlIniValue(Unit, "FoamModule", sValue)
        sValue = GetCalibrationItem(Unit, "CONTROLLER", "PumpsModule")
        If sValue <> GetString(sIniFile, "PumpsModule") Then SaveControlIniValue(Unit, "PumpsModule", sValue)
        sValue = GetCalibrationItem(Unit, "CONTROLLER", "VesselSize")
        If sValue <> GetString(sIniFile, "VesselSize") Then SaveControlIniValue(Unit, "VesselSize", sValue)
        sValue = GetCalibrationItem(Unit, "CONTROLLER", "ControlMode")
        If sValue <> GetString(sIniFile, "ControlMode") Then SaveControlIniValue(Unit, "ControlMode", sValue)
    End Sub

    ''' <summary>
    ''' Restores per-loop calibration for loops 0–15 into the database. It skips a loop whose
    ''' LoopType isn't numeric, whose name is "NONE" in any case, or whose type is 6.
    ''' </summary>
    Private Sub RetrieveLoopCalBackup(ByVal Unit As Integer)
        Dim iLoopType As Integer
        Dim Lp As Integer

        For Lp = 0 To 15
            Dim sLoopName As String = GetDBValue(Unit, Lp, "Loopname")
            Dim sLoopType As String = GetDBValue(Unit, Lp, "LoopType")
            If IsNumeric(sLoopType) Then
                iLoopType = CInt(sLoopType)
                If UCase(sLoopName) <> "NONE" Then
                    If iLoopType <> 6 Then
                        ' The backup is looked up by loop name, not by index, while the database
                        ' is read and written by index Lp.
                        Dim sValue As String = GetCalibrationItem(Unit, sLoopName, "CalFlowRate")
                        ' A non-numeric backup value becomes the default before the comparison, so
                        ' the default is written if the database holds something else. The same
                        ' holds for each key below.
                        If Not IsNumeric(sValue) Then sValue = ".016667"
                        If sValue <> GetDBValue(Unit, Lp, "CalFlowRate") Then SaveDBValue(Unit, Lp, "CalFlowRate", sValue, False)
                        sValue = GetCalibrationItem(Unit, sLoopName, "CalSpanGain")
                        If Not IsNumeric(sValue) Then sValue = "1"
                        If sValue <> GetDBValue(Unit, Lp, "CalSpanGain") Then SaveDBValue(Unit, Lp, "CalSpanGain", sValue, False)
                        sValue = GetCalibrationItem(Unit, sLoopName, "InputOffset")
                        If Not IsNumeric(sValue) Then sValue = "0"
                        If sValue <> GetDBValue(Unit, Lp, "InputOffset") Then SaveDBValue(Unit, Lp, "InputOffset", sValue, False)
                        sValue = GetCalibrationItem(Unit, sLoopName, "ZeroStandard")
                        If Not IsNumeric(sValue) Then sValue = "0"
                        If sValue <> GetDBValue(Unit, Lp, "ZeroStandard") Then SaveDBValue(Unit, Lp, "ZeroStandard", sValue, False)
                        sValue = GetCalibrationItem(Unit, sLoopName, "OnModeScale")
                        If Not IsNumeric(sValue) Then sValue = "20"
                        If sValue <> GetDBValue(Unit, Lp, "OnModeScale") Then SaveDBValue(Unit, Lp, "OnModeScale", sValue, False)
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Walks each USB controller-to-device association, takes the device ID from its Dependent
    ''' path, and looks up that PnP entity. It returns True at the first entity whose Name,
    ''' Description or Manufacturer contains Name, ignoring case.
    ''' </summary>
    Public Function IsUSBDevicePresent(ByVal Name As String) As Boolean
        Dim USBControllerDevice As ManagementObject
        Dim Dependent As String
        Dim IDPosistion As Integer
        Dim DeviceID As String
        Dim PhysicalObj As ManagementObject
        Dim Query As ManagementObjectSearcher

        Dim QueryCollection1 As ManagementObjectCollection
        Dim QueryCollection2 As ManagementObjectCollection

        Dim Search As New System.Management.ManagementObjectSearcher("Select * from Win32_USBControllerDevice")
        QueryCollection1 = Search.Get

        Try
        For Each USBControllerDevice In QueryCollection1
            ' Dependent is an object path ending in DeviceID="…". Removing the double quotes
            ' leaves the bare ID after the "=".
            Dependent = USBControllerDevice("Dependent").ToString.Replace("""", "") 'Device

            ' Get the DeviceID that is embedded in the Dependent
            ' property from the Win32_USBControllerDevice easily
            IDPosistion = Dependent.IndexOf("=") + 1
            ' IndexOf finds the first "=", and +1 skips it. With no "=", IndexOf gives -1, so the
            ' whole string is used.
            DeviceID = Dependent.Substring(IDPosistion)
            Query = New ManagementObjectSearcher("Select * From Win32_PnPEntity Where DeviceID = '" & DeviceID & "'")
            QueryCollection2 = Query.Get()

            Try
            For Each PhysicalObj In QueryCollection2
                ' Returning from inside both Try blocks still runs both Finally blocks, so the
                ' per-device and outer collections are disposed.
                If InStr(UCase(CStr(PhysicalObj("Name"))), UCase(Name)) > 0 Then Return True
                If InStr(UCase(CStr(PhysicalObj("Description"))), UCase(Name)) > 0 Then Return True
                If InStr(UCase(CStr(PhysicalObj("Manufacturer"))), UCase(Name)) > 0 Then Return True
            Next
            Finally
                ' Runs on every iteration, so each per-device searcher is freed before the next
                ' one is created.
                QueryCollection2.Dispose()
                Query.Dispose()
            End Try
        Next
        Finally
            QueryCollection1.Dispose()
            Search.Dispose()
        End Try

        ' Reached only when no associated entity matched.
        Return False
    End Function

    ''' <summary>
    ''' Opens the current user's key read-only and returns its "SBC Type" value. The result is ""
    ''' when the key or value is absent, and also after any exception, once the message box is
    ''' dismissed.
    ''' </summary>
    Public Function GetSBCType() As String
        Dim SKey As Microsoft.Win32.RegistryKey
        Dim SBCType As String

        Try
            SBCType = ""
            SKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\\New Brunswick Scientific\\CGBLU\\SBC", False)

            ' GetValue falls back to "" when the value name is missing, so CStr never sees Nothing
            ' here.
            If Not SKey Is Nothing Then SBCType = CStr(SKey.GetValue("SBC Type", ""))
            If Not SKey Is Nothing Then SKey.Close()

            Return SBCType
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return ""

        End Try
    End Function
    ''' <summary>
    ''' Sequential layout with Pack 1: two 32-bit integers, 8 bytes in total.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Structure LUID
        Dim LowPart As Integer
        Dim HighPart As Integer
    End Structure
    ''' <summary>
    ''' 8-byte LUID followed by a 32-bit attribute word, 12 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Structure LUID_AND_ATTRIBUTES
        Dim theLuid As LUID
        Dim Attributes As Integer
    End Structure
    ''' <summary>
    ''' Count followed by one inline LUID and attribute pair, 16 bytes. This layout has room for
    ''' exactly one privilege entry.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Structure TOKEN_PRIVILEGES
        Dim PrivilegeCount As Integer
        Dim theLuid As LUID
        Dim Attributes As Integer
    End Structure

End Module
