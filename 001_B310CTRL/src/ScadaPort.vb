Friend Module ScadaPort
    ''' <summary>
    ''' One instance shared program-wide; Nothing until assigned.
    ''' </summary>
    Friend mSCADAPort As clsSCADAPort
    ''' <summary>
    ''' Stays Nothing until created, so create it before waiting on it.
    ''' </summary>
    Friend mEdgePortMutex As Threading.Mutex = Nothing
End Module
