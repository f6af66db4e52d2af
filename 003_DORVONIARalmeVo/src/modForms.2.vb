Imports System.IO

Imports B310CTRL

Module modForms
    Structure SYSTEMTIME
        Dim wYear As Short
        Dim wMonth As Short
        Dim wDayOfWeek As Short
        Dim wDay As Short
        Dim wHour As Short
        Dim wMinute As Short
        Dim wSecond As Short
        Dim wMilliseconds As Short
    End Structure


    Private Declare Function SetSystemTime Lib "kernel32" (ByRef lpSystemTime As SYSTEMTIME) As Integer
    Public Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    Public Declare Function GetPrivateProfileSection Lib "kernel32" Alias "GetPrivateProfileSectionA" (ByVal lpAppName As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    Public Declare Function WritePrivateProfileSection Lib "kernel32" Alias "WritePrivateProfileSectionA" (ByVal lpAppName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
    Public Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
    Public Declare Sub GetSystemTime Lib "kernel32" (ByRef lpSystemTime As SYSTEMTIME)
    Public Declare Function GetSystemTimeAdjustment Lib "kernel32" (ByRef lpTimeAdjustment As Integer, ByRef lpTimeIncrement As Integer, ByRef lpTimeAdjustmentDisabled As Boolean) As Integer
    Public Declare Function SetSystemTimeAdjustment Lib "kernel32" (ByVal dwTimeAdjustment As Integer, ByVal bTimeAdjustmentDisabled As Boolean) As Integer
    Public Event notify_geo1(ByVal x As Integer)
    ''' <summary>
    ''' Screen index values are not contiguous. 13, 14 and 16 to 19 are unused, the setup pages sit
    ''' at 20 to 26, and 50 to 53 are resource groups. A new screen needs a value not already taken.
    ''' </summary>
    Public Const ISUMMARY As Integer = 0
    Public Const ICALIBRATION As Integer = 1
    Public Const ICASCADE As Integer = 2
    Public Const ITREND As Integer = 3
    Public Const IPUMP As Integer = 4
    Public Const IALMSUM As Integer = 5
    Public Const IALMSET As Integer = 6
    Public Const IALMCUR As Integer = 7
    Public Const IALMHIS As Integer = 8
    Public Const ISETUP1 As Integer = 9
    Public Const ISETUP2 As Integer = 10
    Public Const IGAUGE As Integer = 11
    Public Const ISTERIL As Integer = 12
    Public Const IHDW As Integer = 20
    Public Const ILPTYPE As Integer = 21
    Public Const ILIMITS As Integer = 22
    Public Const IGAINS As Integer = 23
    Public Const IINPUTS As Integer = 24
    Public Const IOUTPUTS As Integer = 25
    Public Const IGASMIX As Integer = 26
    Public Const ICIP As Integer = 15
    Public Const ICOMMON As Integer = 30
    Public Const ILRGCHARS As Integer = 50
    Public Const ISMLCHARS As Integer = 51
    Public Const INUMBERS As Integer = 52
    Public Const IALMMSG As Integer = 53
    Public CurrentForm As Object

    ''' <summary>
    ''' Sets gsMainDir, the base folder for config and database files. It always ends in "\" so file
    ''' names can be appended directly, giving C:\DORVONIA\ here.
    ''' </summary>
    Public Sub SetMainDirectory()
        'this code sets the DORVONIA main directory to read and write all config and dbs
        Try


            Dim sMainDir As String = ""
            Dim sTest As String
            sMainDir = "C:\DORVONIA"
            ' Test to Make sure That MainDir Has a "\" at the end of the dir else add one 
            sTest = Mid(sMainDir, Len(sMainDir))
            If sTest = "\" Then
            Else
                sMainDir = sMainDir + "\"
            End If
            gsMainDir = sMainDir

        Catch ex As Exception
            MsgBox(ex.Message + vbCrLf + vbCrLf + ex.StackTrace, MsgBoxStyle.Critical, "ERROR:ModForms-SetMainDir")
            ' Logging is skipped when EvLogger has not been set; the message box is still shown.
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ErrLog, clsQUAVOVEXEventLogger.LogTargets.Logfile, ex.Message + ex.StackTrace)
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' End stops the process at once. Form closing events and Dispose calls do not run.
    ''' </summary>
    Sub EndProgram()
        End
    End Sub

    Private Sub Notes()
        '5/7/2008 added code to trap shift f8 and f9 on both cal and tmfc cal screens. It backups general calibration info 
        'on /d to /c. This is usefull through software changes (more ReadCalibration/SaveCalibration changes
    End Sub
End Module
