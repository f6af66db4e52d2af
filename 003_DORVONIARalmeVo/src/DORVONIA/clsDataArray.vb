' Keeps a rolling history of one control loop's value in a circular buffer of 8640
' single-precision slots, where 1.0E+20 marks a slot with no data. LogData or LogSP is called
' repeatedly, and each call is counted as five seconds. Once enough calls add up to the log
' interval, one sample of the loop's current value or set point is written at the write position,
' which then advances and wraps. GetLoggerData turns a number of seconds in the past into a slot
' behind that position and formats it. Changing LogInterval resamples the stored history so
' existing samples keep roughly their age.
Imports DORVONIA.RalmeVo
Namespace Global.DORVONIA
Friend Class clsDataArray
    Implements IDisposable

    ''' <summary>
    ''' Only slots 0 to 8639 are used anywhere here; a value above 1.0E+19 is read back as no data.
    ''' </summary>
    Private masDataArray(8640) As Single
    Private miUnitNumber As Integer
    Private miLoopNumber As Integer
    Private miLogInterval As Integer        'Log interval in seconds
    Private miLogPosition As Integer        'Next available position in the array
    Private miLogIndex As Integer           'pointer during data retrieval
    Private miLogCounter As Integer         'Array will be updated at 5 sec intervals
    Private miLoggedTime As Long            'Tracks the amount of log time available, limited to 8640 * 60 sec

    ''' <summary>
    ''' Shared grid of loops indexed by unit, then loop number; UnitNumber and LoopNumber select one
    ''' cell.
    ''' </summary>
    Private moLoops(,) As B310CTRL.clsB310Loop

    Public Sub New(ByRef Loops(,) As B310CTRL.clsB310Loop)
        moLoops = Loops
        For ii As Integer = 0 To 8639
            masDataArray(ii) = 1.0E+20
        Next

        ' A unit or loop number of -1 means no source, so logging stores only the no-data marker
        ' until both are set.
        miUnitNumber = -1
        miLoopNumber = -1
        miLogInterval = 5
        miLogPosition = 0
        miLogCounter = 0
        miLoggedTime = 0
    End Sub

    Public Property LoopNumber() As Integer
        Get
            Return miLoopNumber
        End Get
        Set(ByVal Value As Integer)
            ' Anything outside 0 to 31 becomes -1, which makes LogData and LogSP write the no-data
            ' marker instead of reading a loop.
            If ((Value >= 0) And (Value <= 31)) Then
                miLoopNumber = Value
            Else
                miLoopNumber = -1
            End If
        End Set
    End Property

    Public Property UnitNumber() As Integer
        Get
            Return miUnitNumber
        End Get
        Set(ByVal Value As Integer)
            ' Valid units are 0 to 3; any other value disables reads the same way an invalid loop
            ' number does.
            If ((Value >= 0) And (Value <= 3)) Then
                miUnitNumber = Value
            Else
                miUnitNumber = -1
            End If
        End Set
    End Property

    Public Property LogInterval() As Integer
        Get
            Return miLogInterval
        End Get
        Set(ByVal Value As Integer)
            Dim ToIndex, FromIndex, Scale, IncrVal As Integer

            'round value to 5 second increments.
            IncrVal = (Value \ 5) * 5

            ' Example: 27 becomes 25, and 0 to 4 or negative values become 5, so the interval is
            ' always a positive multiple of five.
            If IncrVal < 5 Then IncrVal = 5

            'if no change exit sub.
            If (IncrVal = miLogInterval) Then Exit Property

            If IncrVal > miLogInterval Then
                'IncrVal is greater than current setting.
                'shift data at interval that does not exceed number of seconds in one
                'month and set remaining items to not-a-number.
                Scale = IncrVal \ miLogInterval
                ' Walks from newest to oldest, copying the sample ii*new/old slots back into slot
                ' ii; the source is never nearer the write position than the target, so it is read
                ' before being overwritten. Example: going from 5 to 10 seconds fills 4320 slots,
                ' with pos-1 taking pos-2 and pos-2 taking pos-4.
                For ii As Integer = 1 To CInt(8640L * miLogInterval \ IncrVal)
                    ToIndex = miLogPosition - ii
                    If ToIndex < 0 Then
                        ToIndex = ToIndex + 8640
                    End If

                    FromIndex = miLogPosition - CInt(ii * CLng(IncrVal) \ miLogInterval)
                    If FromIndex < 0 Then
                        FromIndex = FromIndex + 8640
                    End If
                    masDataArray(ToIndex) = masDataArray(FromIndex)
                Next

                ' These older slots have no source at the longer interval, so they are cleared to
                ' the no-data marker.
                For ii As Integer = CInt(8640L * miLogInterval \ IncrVal) + 1 To 8639
                    ToIndex = miLogPosition - ii
                    If ToIndex < 0 Then
                        ToIndex = ToIndex + 8640
                    End If

                    masDataArray(ToIndex) = 1.0E+20
                Next
            ElseIf IncrVal < miLogInterval Then
                'IncrVal is less than current setting.
                'duplicate samples for the number of values between current and new interval.
                'use midpoint calculation when samples do not divide evently.
                Scale = miLogInterval \ IncrVal
                ' Runs from the oldest slot toward pos-1, so each far target is written before the
                ' nearer slot it copies from changes. Example: going from 10 to 5 seconds, pos-1
                ' and pos-2 both take pos-1, and pos-3 takes pos-2, so each old sample appears
                ' twice.
                For ii As Integer = 1 To 8639
                    ToIndex = miLogPosition - (8640 - ii)
                    If ToIndex < 0 Then
                        ToIndex = ToIndex + 8640
                    End If

                    FromIndex = miLogPosition - CInt((8640 - ii - 1) * CLng(IncrVal) \ miLogInterval) - 1
                    If FromIndex < 0 Then
                        FromIndex = FromIndex + 8640
                    End If
                    masDataArray(ToIndex) = masDataArray(FromIndex)
                Next
            End If
            ' Stored only after resampling, because both index formulas depend on the old interval
            ' still held here.
            miLogInterval = IncrVal
        End Set
    End Property

    Public ReadOnly Property LoggedTime() As Long
        Get
            Return miLoggedTime
        End Get
    End Property

    Public Sub LogData()
        miLogCounter += 1

        ' With a 30 second interval, a sample is taken on every sixth call and LoggedTime grows by
        ' 30.
        If (miLogCounter * 5) >= miLogInterval Then
            miLoggedTime += (miLogCounter * 5L)
            ' Caps LoggedTime at 518400 seconds, which is 8640 slots at 60 seconds each.
            If miLoggedTime >= (8640 * 60) Then miLoggedTime = (8640 * 60)
            miLogCounter = 0

            If miLogPosition >= 8640 Then miLogPosition = 0

            If miUnitNumber >= 0 And miLoopNumber >= 0 And Not moLoops Is Nothing Then
                ' Any exception from the loop lookup or its value stores the no-data marker rather
                ' than reaching the caller.
                Try
                    masDataArray(miLogPosition) = moLoops(miUnitNumber, miLoopNumber).CurrValue
                Catch ex As Exception
                    masDataArray(miLogPosition) = 1.0E+20
                End Try
            Else
                masDataArray(miLogPosition) = 1.0E+20
            End If

            miLogPosition += 1

            ' Wrapping keeps the position on the next slot to write, which also holds the oldest
            ' sample once the buffer has filled.
            If miLogPosition >= 8640 Then miLogPosition = 0
        End If

    End Sub

    ''' <summary>
    ''' Uses the same scheduling as LogData but records the set point; both share the counter,
    ''' position and buffer, so calling both on one instance advances them twice.
    ''' </summary>
    Public Sub LogSP()
        miLogCounter += 1

        If (miLogCounter * 5) >= miLogInterval Then
            miLoggedTime += (miLogCounter * 5L)
            If miLoggedTime >= (8640 * 60) Then miLoggedTime = (8640 * 60)
            miLogCounter = 0

            If miLogPosition >= 8640 Then miLogPosition = 0

            If miUnitNumber >= 0 And miLoopNumber >= 0 And Not moLoops Is Nothing Then
                Try
                    masDataArray(miLogPosition) = moLoops(miUnitNumber, miLoopNumber).SetPoint
                Catch ex As Exception
                    masDataArray(miLogPosition) = 1.0E+20
                End Try
            Else
                masDataArray(miLogPosition) = 1.0E+20
            End If

            miLogPosition += 1

            If miLogPosition >= 8640 Then miLogPosition = 0
        End If

    End Sub

    Public Function GetLoggerData(ByVal PastSeconds As Long) As String
        Dim ResultValue As Single
        Dim decimalPlaces As Integer

        ' Converts seconds into a count of slots back from the write position. Example: with
        ' position 100 and a 5 second interval, 1000 seconds gives 200 slots, which wraps to 100 +
        ' 8640 - 200 = 8540.
        miLogIndex = CInt(PastSeconds \ miLogInterval)

        If miLogIndex >= 8640 Then
            Return "No Data"
        End If

        If miLogIndex <= miLogPosition Then
            miLogIndex = miLogPosition - miLogIndex
        Else   'must be rotated
            miLogIndex = miLogPosition + 8640 - miLogIndex
        End If

        ' Slots that were never written, were cleared, or followed a failed read hold 1.0E+20.
        If masDataArray(miLogIndex) > 1.0E+19 Then
            Return "No Data"
        End If

        ResultValue = masDataArray(miLogIndex)
        ' The selected loop's decimal places pick the format; any value other than 0, 1 or 2 gets
        ' three decimals.
        decimalPlaces = moLoops(miUnitNumber, miLoopNumber).DecimalPlaces
        If decimalPlaces = 0 Then
            Return Format(ResultValue, "####0")
        ElseIf decimalPlaces = 1 Then
            Return Format(ResultValue, "###0.0")
        ElseIf decimalPlaces = 2 Then
            Return Format(ResultValue, "###0.00")
        Else
            Return Format(ResultValue, "##0.000")
        End If

    End Function

    ''' <summary>
    ''' Clears history and timing but keeps the unit, loop and interval selections.
    ''' </summary>
    Public Sub ResetDataArray()
        For ii As Integer = 0 To 8639
            masDataArray(ii) = 1.0E+20
        Next
        miLogPosition = 0
        miLogCounter = 0
        miLoggedTime = 0
    End Sub


#Region " IDisposable Support "
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
        End If 'Free unmanaged resources when explicitly called
        ' Drops the reference to the loop grid, after which LogData and LogSP write only the
        ' no-data marker.
        moLoops = Nothing
    End Sub
#End Region

End Class
End Namespace
