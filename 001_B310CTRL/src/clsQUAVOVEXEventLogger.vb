Imports System.IO
Imports System.Threading
''' <summary>
''' This class is designed to log events to a logfile or store them in a central log
''' based on a filter.
''' </summary>
Public Class clsQUAVOVEXEventLogger
    ''' <summary>
    ''' LogTargets values are powers of two, and LogEvent tests the FILE bit of EvTarget, so a
    ''' combined value such as FILE Or CONSOLE (9) also reaches the file, as do FILE and ALL.
    ''' </summary>
    Public Enum LogTargets As Integer
        NONE = 0
        FILE = 1
        DATABASE = 2
        SERVER_EVENT_LOG = 4
        CONSOLE = 8
        ALL = 255
    End Enum

    ''' <summary>
    ''' Severity falls as the value rises, so the filter in LogEvent passes every value at or below
    ''' FilterLevel, and NONE (0) always passes.
    ''' </summary>
    Public Enum LogType As Integer
        NONE = 0
        CRITICAL = 1
        ERR = 2
        WARNING = 4
        INFO = 8
        DEBUG = 16
        OTHER = 32
        ALL = 255
    End Enum

    Private msDefaultLogFile As String = "C:\QUAVOVEXEventLog.log"
    Private msLogFile As String = ""
    Private msLogHeader As String
    Private miFilterLevel As LogType
    Private mMutex As Mutex

    Public Property FilterLevel As LogType
        Get
            Return miFilterLevel
        End Get
        Set(ByVal value As LogType)
            miFilterLevel = value
        End Set
    End Property

    ''' <summary>
    ''' An empty LogFile falls back to the default path, and a header line is written at once,
    ''' creating the file if it is missing.
    ''' </summary>
    Sub New(ByVal LogFile As String, ByVal LogHeader As String)
        msLogFile = LogFile
        msLogHeader = LogHeader
        miFilterLevel = LogType.ERR
        If msLogFile = "" Then
            msLogFile = msDefaultLogFile
        End If
        Dim fi As FileInfo
        fi = New FileInfo(msLogFile)
        Dim sw As StreamWriter
        If fi.Exists Then
            sw = fi.AppendText
        Else
            sw = New StreamWriter(msLogFile)
        End If
        If sw IsNot Nothing Then
            ' The header text is followed directly by the current date and time, with no
            ' separator.
            sw.WriteLine(msLogHeader & Now())
            sw.Close()
        End If
        'Mutex to support multi threading and process
        mMutex = New Mutex()

        ' The instance is assigned to ActivityLog.Logger as the last step of construction.
        ActivityLog.Logger = Me

    End Sub

    ''' <summary>
    ''' This sub logs an event to the selected target
    ''' </summary>
    ''' <param name="EvType">The event type NONE-0, CRITICAL-1, ERROR-2, WARNING-4, INFO-8, DEBUG-16, OTHER-32, ALL-255</param>
    ''' <param name="EvTarget">The event target NONE-0, FILE-1, DATABASE-2, SERVER_EVENT_LOG-4, CONSOLE-8, ALL-255</param>
    ''' <param name="Ev">The event description to be logged</param>
    Public Sub LogEvent(ByVal EvType As LogType, ByVal EvTarget As LogTargets, ByVal Ev As String)
        ' With the default filter ERR (2), CRITICAL (1) and ERR pass, while WARNING (4), INFO and
        ' DEBUG are dropped; ALL (255) passes only when FilterLevel is ALL.
        If EvType > miFilterLevel Then Exit Sub

        Dim sOutEvent As String

        If (EvTarget And LogTargets.FILE) = LogTargets.FILE Then
            Dim sBuf As String
            Dim fi As FileInfo
            Dim sr As StreamReader
            Dim sw As StreamWriter

            Try
                If mMutex Is Nothing Then Exit Sub
                ' Each event line starts with its severity name.
                Select Case EvType
                    Case LogType.NONE
                        sOutEvent = "NONE: "
                    Case LogType.CRITICAL
                        sOutEvent = "CRITICAL: "
                    Case LogType.ERR
                        sOutEvent = "ERROR: "
                    Case LogType.WARNING
                        sOutEvent = "WARNING: "
                    Case LogType.DEBUG
                        sOutEvent = "DEBUG: "
                    Case LogType.INFO
                        sOutEvent = "INFO: "
                    Case LogType.ALL
                        sOutEvent = "ALL: "
                    Case LogType.OTHER
                        sOutEvent = "OTHER: "
                End Select

                'lock file while writing
                mMutex.WaitOne()

                ' Existence is checked again on every call, so a deleted log file is recreated
                ' rather than failing.
                fi = New FileInfo(msLogFile)
                If Not fi.Exists() Then
                    sw = fi.CreateText
                Else
                    ' Above 5,120,000 bytes, the whole file is read into memory and rewritten with
                    ' only its later half.
                    If fi.Length > 5120000 Then
                        sr = fi.OpenText()
                        sBuf = sr.ReadToEnd()
                        ' Mid is 1-based, so a 10-character buffer keeps characters 5 to 10, six
                        ' in all.
                        sBuf = Mid(sBuf, Len(sBuf) \ 2)
                        sr.Close()
                        fi.Delete()
                        sw = fi.CreateText
                        sw.Write(sBuf)
                        sw.WriteLine("CRITICAL: " & Now() & " Event Log reached size limit and was truncated.")
                    Else
                        sw = fi.AppendText
                    End If
                End If

                If Not sw Is Nothing Then
                    ' The line reads as prefix, timestamp, two spaces, then the event text.
                    sOutEvent &= Now()
                    sOutEvent &= "  " & Ev
                    sw.WriteLine(sOutEvent)
                    sw.Close()
                End If
                fi = Nothing

                'release lock
                mMutex.ReleaseMutex()
            Catch ex As Exception
                ' If the exception came before WaitOne, the mutex is not held and ReleaseMutex
                ' throws; that second exception is swallowed here.
                Try
                    mMutex.ReleaseMutex()
                Catch ex1 As Exception

                End Try
            End Try

        End If

    End Sub

End Class
