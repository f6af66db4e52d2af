Friend Module ScadaPort
    ''' <summary>
    ''' One instance shared program-wide; Nothing until assigned.
    ''' </summary>
    Friend mSCADAPort As clsSCADAPort
    ''' <summary>
    ''' Stays Nothing until created, so create it before waiting on it.
    ''' </summary>
    Friend mEdgePortMutex As Threading.Mutex = Nothing

    ''' <summary>
    ''' A loop setting changed from SCADA; the application keeps it in its loop database through
    ''' the clsSCADAPort.SaveDBValueRequest event (keyed by unit number).
    ''' </summary>
    Friend Sub SaveDBValue(ByVal Ctrl As clsB310Controller, ByVal LoopNum As Integer, ByVal Key As String, ByVal Value As String, ByVal Flush As Boolean)
        If mSCADAPort IsNot Nothing Then mSCADAPort.OnSaveDBValue(Ctrl.ControllerNumber, LoopNum, Key, Value, Flush)
    End Sub

    Friend Sub SaveControlIniValue(ByVal Ctrl As clsB310Controller, ByVal Item As String, ByVal Value As String)
        If mSCADAPort IsNot Nothing Then mSCADAPort.OnSaveControlIniValue(Ctrl.ControllerNumber, Item, Value)
    End Sub

    Friend Sub SaveCalibrationValue(ByVal Ctrl As clsB310Controller, ByVal Section As String, ByVal Item As String, ByVal Value As String)
        If mSCADAPort IsNot Nothing Then mSCADAPort.OnSaveCalibrationValue(Ctrl.ControllerNumber, Section, Item, Value)
    End Sub
End Module
