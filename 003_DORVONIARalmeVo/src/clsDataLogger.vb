' Records value and setpoint history for 4 units of 32 loops each. The constructor creates two
' clsDataArray objects per unit and loop, sets default trend settings, and starts a timer that
' fires every 5 seconds. On each tick, the value and setpoint arrays of every active loop are
' logged while a mutex is held; ResetAllDataArrays and LogSeconds take the same mutex. The read
' functions check the unit and loop range and return the live reading when the requested age is
' under one log interval, otherwise the logged sample, and "No Data" for inactive loops or errors.
' Dispose releases the arrays and settings and stops the timer.
Imports System.Threading

Partial Public Class clsDataLogger
    Implements IDisposable

    ''' <summary>
    ''' System.Threading.Timer runs its callback on a thread-pool thread, so ticks can run at the
    ''' same time as calls from other threads.
    ''' </summary>
    Private mDLogTmr As Timer  'Used for DataLogger timed interval
    ''' <summary>
    ''' Value history per (unit 0-3, loop 0-31); moSPArray below holds the matching setpoint
    ''' history.
    ''' </summary>
    Private moDataArray(3, 31) As clsDataArray
    Private moSPArray(3, 31) As clsDataArray

    Private moLoops(,) As B310CTRL.clsB310Loop
    Private moSettings As clsTrendSettings
    ''' <summary>
    ''' Passed as the timer's state argument; DataLogTmrElapsed does not read it.
    ''' </summary>
    Private Class StateObject
        Public Value As Integer = 0
        Public TmrRef As Timer = Nothing
        Public TmrOn As Boolean = False
    End Class 'StateObject

    'Data Logger Timer State and other variables
    Private moTmrState As StateObject
    ''' <summary>
    ''' Advances by 5 on every tick, whether or not any loop is active.
    ''' </summary>
    Private miLogSeconds As Long
    ''' <summary>
    ''' True while a tick is running; a callback that arrives meanwhile returns at once instead of
    ''' waiting. Exposed as LogThrdStat.
    ''' </summary>
    Private mbDataLoggerFlag As Boolean
    Private mMutex As Mutex
    Private mLogCount As Long

    Private Sub DataLogTmrElapsed(ByVal State As Object)
        If mbDataLoggerFlag Then Return

        mbDataLoggerFlag = True

        mLogCount += 1
        ' Wraps back to 0 after 30000 ticks.
        If mLogCount > 30000 Then mLogCount = 0
        If EvLogger IsNot Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.DEBUG, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.FILE, "DataLogger TimerElapsed")

        If moLoops Is Nothing Then Exit Sub

        ' Held for the whole sweep so that a reset cannot clear arrays halfway through a tick's
        ' writes.
        mMutex.WaitOne()

        For i As Integer = 0 To 3
            For j As Integer = 0 To 31
                ' The try is per loop, so one failing loop is logged and the remaining loops are
                ' still logged.
                Try
                    If moLoops(i, j) IsNot Nothing Then
                        If moLoops(i, j).Active Then
                            moDataArray(i, j).LogData()
                            ' Both arrays are advanced on the same tick, and SetLogInterval keeps
                            ' their intervals equal, so value and setpoint samples of a loop
                            ' occupy matching slots.
                            moSPArray(i, j).LogSP()
                        End If
                    End If
                Catch ex As Exception
                    If EvLogger IsNot Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
                End Try
            Next
        Next

        Try
            miLogSeconds += 5
        Catch ex As Exception
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        End Try

        mMutex.ReleaseMutex()
        mbDataLoggerFlag = False

        If EvLogger IsNot Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.DEBUG, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.FILE, "DataLogger TimerElapsed Exit")
    End Sub

    Public Sub New(ByRef Loops(,) As B310CTRL.clsB310Loop)
        If EvLogger IsNot Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.DEBUG, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.FILE, "New clsDataLogger")

        mMutex = New Mutex
        miLogSeconds = 0
        mLogCount = 0

        moSettings = New clsTrendSettings

        ' Gives the settings object a reference back to this logger.
        moSettings.DataLogger = Me

        mbDataLoggerFlag = False

        moLoops = Loops

        For u As Integer = 0 To 3
            InitializeTrendSettings(u)
        Next

        'Set initial Timer state
        moTmrState = New StateObject()
        Dim TmrCallBack As New TimerCallback(AddressOf DataLogTmrElapsed)

        'Create DataLogger Timer
        mDLogTmr = New Timer(TmrCallBack, moTmrState, 5000, 5000)
    End Sub

    ''' <summary>
    ''' Gives each loop of the unit its value and setpoint logs and starts the unit's eight trend
    ''' slots empty (no loop selected), on a 60-minute time axis.
    ''' </summary>
    Private Sub InitializeTrendSettings(ByVal Unit As Integer)
        ' Each array receives the whole shared table plus its own unit and loop number, which it
        ' needs to read its own entry.
        For LoopNum As Integer = 0 To 31
            moDataArray(Unit, LoopNum) = New clsDataArray(moLoops)
            moDataArray(Unit, LoopNum).UnitNumber = Unit
            moDataArray(Unit, LoopNum).LoopNumber = LoopNum
            moSPArray(Unit, LoopNum) = New clsDataArray(moLoops)
            moSPArray(Unit, LoopNum).UnitNumber = Unit
            moSPArray(Unit, LoopNum).LoopNumber = LoopNum
        Next
        For Position As Integer = 0 To 7
            moSettings.SelectedLoopNumber(Unit, Position) = -1
            moSettings.DisplayHigh(Unit, Position) = 100
            moSettings.DisplayLow(Unit, Position) = 0
        Next
        moSettings.TimeAxisMins(Unit) = 60
    End Sub

    Public Function GetLoggedTime(ByVal Unit As Integer, ByVal LoopNum As Integer) As Long
        If (Unit >= 0 And Unit <= 3) And (LoopNum >= 0 And LoopNum <= 31) Then
            Return moDataArray(Unit, LoopNum).LoggedTime
        Else
            Return 0
        End If
    End Function

    Public Function GetLoggerData(ByVal Unit As Integer, ByVal LoopNum As Integer, ByVal PastSeconds As Long) As String
        If (Unit >= 0 And Unit <= 3) And (LoopNum >= 0 And LoopNum <= 31) Then
            ' An age shorter than one interval (for example, 3 s at a 5 s interval gives 0)
            ' returns the live value instead of history.
            If PastSeconds \ moDataArray(Unit, LoopNum).LogInterval = 0 Then
                Return GetPV(Unit, LoopNum)
            End If
            Try
                ' An inactive loop reports "No Data" even if history exists; an exception, such as
                ' from a missing loop entry, is caught and also gives "No Data".
                If moLoops(Unit, LoopNum).Active = False Then Return "No Data"
                Return moDataArray(Unit, LoopNum).GetLoggerData(PastSeconds)
            Catch ex As Exception
                Return "No Data"
            End Try
        End If
        Return "No Data"

    End Function

    Public Function GetSPData(ByVal Unit As Integer, ByVal LoopNum As Integer, ByVal PastSeconds As Long) As String
        If (Unit >= 0 And Unit <= 3) And (LoopNum >= 0 And LoopNum <= 31) Then
            ' Uses the value array's interval, which SetLogInterval keeps equal to the setpoint
            ' array's.
            If PastSeconds \ moDataArray(Unit, LoopNum).LogInterval = 0 Then
                Return GetSP(Unit, LoopNum)
            End If
            Try
                If moLoops(Unit, LoopNum).Active = False Then Return "No Data"
                Return moSPArray(Unit, LoopNum).GetLoggerData(PastSeconds)
            Catch ex As Exception
                Return "No Data"
            End Try
        End If
        Return "No Data"

    End Function

    Public Function GetPV(ByVal Unit As Integer, ByVal LoopNum As Integer) As String
        If (Unit >= 0 And Unit <= 3) And (LoopNum >= 0 And LoopNum <= 31) Then
            Dim decimalPlaces As Integer
            Try
                If moLoops(Unit, LoopNum).Active Then
                    decimalPlaces = moLoops(Unit, LoopNum).DecimalPlaces
                    ' A DecimalPlaces of 3 or more formats with three decimals, the same as the
                    ' logged history.
                    If decimalPlaces = 0 Then
                        Return Format(moLoops(Unit, LoopNum).CurrValue, "####0")
                    ElseIf decimalPlaces = 1 Then
                        Return Format(moLoops(Unit, LoopNum).CurrValue, "###0.0")
                    ElseIf decimalPlaces = 2 Then
                        Return Format(moLoops(Unit, LoopNum).CurrValue, "###0.00")
                    Else
                        Return Format(moLoops(Unit, LoopNum).CurrValue, "##0.000")
                    End If
                Else
                    Return "No Data"
                End If
            Catch ex As Exception
                Return "No Data"
            End Try
        End If
        Return "No Data"

    End Function

    Public Function GetSP(ByVal Unit As Integer, ByVal LoopNum As Integer) As String
        If (Unit >= 0 And Unit <= 3) And (LoopNum >= 0 And LoopNum <= 31) Then
            Dim decimalPlaces As Integer
            Try
                If moLoops(Unit, LoopNum).Active Then
                    decimalPlaces = moLoops(Unit, LoopNum).DecimalPlaces
                    If decimalPlaces = 0 Then
                        Return Format(moLoops(Unit, LoopNum).SetPoint, "####0")
                    ElseIf decimalPlaces = 1 Then
                        Return Format(moLoops(Unit, LoopNum).SetPoint, "###0.0")
                    ElseIf decimalPlaces = 2 Then
                        Return Format(moLoops(Unit, LoopNum).SetPoint, "###0.00")
                    Else
                        Return Format(moLoops(Unit, LoopNum).SetPoint, "##0.000")
                    End If
                Else
                    Return "No Data"
                End If
            Catch ex As Exception
                Return "No Data"
            End Try
        End If
        Return "No Data"

    End Function

    Public Function GetOU(ByVal Unit As Integer, ByVal LoopNum As Integer) As String
        If (Unit >= 0 And Unit <= 3) And (LoopNum >= 0 And LoopNum <= 31) Then
            Try
                If moLoops(Unit, LoopNum).Active Then
                    ' Output percent always uses one decimal, whatever the loop's DecimalPlaces
                    ' is.
                    Return Format(moLoops(Unit, LoopNum).OutPercent, "###0.0")
                Else
                    Return "No Data"
                End If
            Catch ex As Exception
                Return "No Data"
            End Try
        End If
        Return "No Data"

    End Function

    Public Sub SetLogInterval(ByVal Unit As Integer, ByVal LoopNum As Integer, ByVal Interval As Integer)
        If (Unit >= 0 And Unit <= 3) And (LoopNum >= 0 And LoopNum <= 31) Then
            ' Both arrays change together so that value and setpoint slots stay aligned;
            ' clsDataArray rounds the interval down to a multiple of 5 (minimum 5) and resamples
            ' existing history.
            moDataArray(Unit, LoopNum).LogInterval = Interval
            moSPArray(Unit, LoopNum).LogInterval = Interval
        End If
    End Sub

    ''' <summary>
    ''' For an out-of-range unit or loop, the function ends without Return and so yields the Integer
    ''' default, 0.
    ''' </summary>
    Public Function GetLogInterval(ByVal Unit As Integer, ByVal LoopNum As Integer) As Integer
        If (Unit >= 0 And Unit <= 3) And (LoopNum >= 0 And LoopNum <= 31) Then
            Return moDataArray(Unit, LoopNum).LogInterval
        End If
    End Function

    Public Sub ResetAllDataArrays(ByVal Unit As Integer)
        Try
            ' Holding the mutex keeps a timer tick from writing into arrays while they are being
            ' cleared. An out-of-range Unit raises inside the try; the catch shows the error and
            ' releases the mutex.
            mMutex.WaitOne()
            For ii As Integer = 0 To 31
                moDataArray(Unit, ii).ResetDataArray()
                moSPArray(Unit, ii).ResetDataArray()
            Next
            mMutex.ReleaseMutex()
        Catch ex As Exception
            MsgBox(ex.ToString)
            mMutex.ReleaseMutex()
        End Try
    End Sub

    Public ReadOnly Property TrendSettings() As DORVONIA.RalmeVo.clsTrendSettings
        Get
            Return moSettings
        End Get
    End Property

    Public ReadOnly Property LogSeconds() As Long
        Get
            Dim TotalSeconds As Long

            Try
                ' Read under the mutex so the value is not taken while a tick is updating it.
                mMutex.WaitOne()
                TotalSeconds = miLogSeconds
                mMutex.ReleaseMutex()
            Catch ex As Exception
                mMutex.ReleaseMutex()
                If EvLogger IsNot Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
            End Try

            Return TotalSeconds
        End Get
    End Property

    ''' <summary>
    ''' Default property; an out-of-range index is caught, logged, and returns Nothing.
    ''' </summary>
    Default Public ReadOnly Property TrendLp(ByVal Unit As Integer, ByVal LpNum As Integer) As B310CTRL.clsB310Loop
        Get
            Try
                Return moLoops(Unit, LpNum)
            Catch ex As Exception
                If EvLogger IsNot Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
                Return Nothing
            End Try
        End Get
    End Property

    Public ReadOnly Property LogCount() As Long
        Get
            Return mLogCount
        End Get
    End Property

    Public ReadOnly Property LogThrdStat() As Boolean
        Get
            Return mbDataLoggerFlag
        End Get
    End Property


#Region " IDisposable Support "
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
        End If 'Free unmanaged resources when explicitly called

        For ii As Integer = 0 To 3
            For jj As Integer = 0 To 31
                moDataArray(ii, jj).Dispose()
                moSPArray(ii, jj).Dispose()
                moDataArray(ii, jj) = Nothing
                moSPArray(ii, jj) = Nothing
            Next
        Next

        moSettings.Dispose()
        moSettings = Nothing
        moLoops = Nothing

        If mDLogTmr IsNot Nothing Then
            ' Stops further callbacks from being scheduled before the timer is disposed.
            mDLogTmr.Change(Timeout.Infinite, Timeout.Infinite)
            mDLogTmr.Dispose()
            mDLogTmr = Nothing
        End If
    End Sub
#End Region
End Class
