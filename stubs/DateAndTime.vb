' Stand-in for the Visual Basic run-time members DateAndTime.DateString and DateAndTime.TimeString as the Setup screen
' sets them to change the clock (frmTabSetup.4.vb, SaveNewTime): Mono's run-time library throws
' PlatformNotSupportedException there. As the run-time library does on Windows, setting one parses the text, reads
' the local time with kernel32's GetLocalTime, changes its date or its time and hands it to SetLocalTime (on this
' machine stubs/win32.c, which records what was asked). DORVONIA.exe builds this file (its .vbproj links it): in the
' program's namespace the name DateAndTime comes before the imported Microsoft.VisualBasic.DateAndTime.
Public Class DateAndTime

    Private Structure SYSTEMTIME
        Dim wYear, wMonth, wDayOfWeek, wDay, wHour, wMinute, wSecond, wMilliseconds As Short
    End Structure

    Private Declare Sub GetLocalTime Lib "kernel32" (ByRef lpSystemTime As SYSTEMTIME)
    Private Declare Function SetLocalTime Lib "kernel32" (ByRef lpSystemTime As SYSTEMTIME) As Integer

    ''' <summary>The date, as M-d-yyyy, M-d-y, M/d/yyyy or M/d/y.</summary>
    Public Shared WriteOnly Property DateString As String
        Set(ByVal Value As String)
            Dim d As Date
            If Not Date.TryParseExact(Value, {"M-d-yyyy", "M-d-y", "M/d/yyyy", "M/d/y"}, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.AllowWhiteSpaces, d) Then
                Throw New InvalidCastException("Conversion from string """ & Left(Value, 32) & """ to type 'Date' is not valid.")
            End If
            Dim st As SYSTEMTIME
            GetLocalTime(st)
            st.wYear = d.Year : st.wMonth = d.Month : st.wDay = d.Day
            SetClock(st)
        End Set
    End Property

    ''' <summary>The time of day, as any time text CDate reads ("9:5:00").</summary>
    Public Shared WriteOnly Property TimeString As String
        Set(ByVal Value As String)
            Dim t As Date = CDate(Value)
            Dim st As SYSTEMTIME
            GetLocalTime(st)
            st.wHour = t.Hour : st.wMinute = t.Minute : st.wSecond = t.Second : st.wMilliseconds = 0
            SetClock(st)
        End Set
    End Property

    Private Shared Sub SetClock(ByRef st As SYSTEMTIME)
        If SetLocalTime(st) = 0 Then Throw New ComponentModel.Win32Exception()
    End Sub

End Class
