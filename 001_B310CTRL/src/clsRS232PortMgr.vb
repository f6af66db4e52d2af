Imports System.Threading
Public Class clsRS232PortMgr
#Region "Private definitions"
    ''' <summary>
    ''' Keyed by the port number as a string; each entry is an mPort shared by every client of that
    ''' port.
    ''' </summary>
    Private colPorts As New Collection
    ''' <summary>
    ''' Bundles one clsRS232 with a per-port mutex and the number of clients holding a reference.
    ''' </summary>
    Private Class mPort
        Private moRS232 As clsRS232
        Private mMutex As Mutex
        Private mClientCount As Integer = 0
        Public Sub New()
            mMutex = New Mutex
        End Sub
        Public Function WaitMutex() As Boolean
            ' Waits up to ten seconds and returns False on timeout; the mutex is unnamed, so it
            ' only serialises threads within this process.
            Return mMutex.WaitOne(10000, False)
        End Function
        Public Sub ReleaseMutex()
            ' Exceptions are swallowed, so releasing a mutex the calling thread does not own is
            ' silently ignored.
            Try
                mMutex.ReleaseMutex()
            Catch ex As System.Exception

            End Try
        End Sub
        Public Property objRS232() As clsRS232
            Get
                Return moRS232
            End Get
            Set(ByVal Value As clsRS232)
                moRS232 = Value
            End Set
        End Property
        Public Property ClientCount() As Integer
            Get
                Return mClientCount
            End Get
            Set(ByVal Value As Integer)
                mClientCount = Value
            End Set
        End Property
    End Class
#End Region

    ''' <summary>
    ''' Returns the shared clsRS232 for the port, or Nothing if the port cannot be opened; every
    ''' non-Nothing result must be balanced by one ReleaseCommPortRef.
    ''' </summary>
    Public Function GetCommPortRef(ByVal PortNum As String) As clsRS232
        Dim objPort As clsRS232PortMgr.mPort
        objPort = Me.GetPortItem(PortNum)
        ' Only the first request for a port probes the hardware; later requests reuse the stored
        ' instance without reopening it.
        If objPort Is Nothing Then
            Dim objRS232 As New clsRS232
            Try
                objRS232.Port = CInt(PortNum)
                objRS232.BaudRate = 9600
                objRS232.DataBit = 8
                objRS232.StopBit = clsRS232.DataStopBit.STOPBIT_1
                objRS232.Parity = clsRS232.DataParity.PARITY_NONE
                objRS232.BufferSize = 256
                ' Opening with 9600 baud, 8 data bits, 1 stop bit and no parity proves the port is
                ' usable; it is closed again, so the caller receives it closed.
                objRS232.Open()
                If Not objRS232.IsOpen Then
                    Return Nothing
                Else
                    objRS232.Close()
                End If
            Catch ex As Exception
                Return Nothing
            End Try
            objPort = New mPort
            objPort.objRS232 = objRS232
            objPort.ClientCount = 0
            colPorts.Add(objPort, PortNum)
        End If
        ' For example two calls for "3" leave the count at 2, and the port is removed only after
        ' two releases.
        objPort.ClientCount += 1
        Return objPort.objRS232
    End Function

    ''' <summary>
    ''' Does nothing for a port without an entry.
    ''' </summary>
    Public Sub ReleaseCommPortRef(ByVal PortNum As String)
        Dim objPort As clsRS232PortMgr.mPort
        If Me.GetPortItem(PortNum) Is Nothing Then Exit Sub
        objPort = colPorts(PortNum)
        objPort.ClientCount -= 1
        ' At zero the port is closed and its entry dropped, so the next GetCommPortRef probes it
        ' afresh.
        If objPort.ClientCount <= 0 Then
            objPort.objRS232.Close()
            objPort.objRS232 = Nothing
            colPorts.Remove(PortNum)
        End If
    End Sub

    ''' <summary>
    ''' Returns False both when the port has no entry and when the ten-second wait times out.
    ''' </summary>
    Public Function WaitForCommMutex(ByVal PortNum As String) As Boolean
        Dim objPort As clsRS232PortMgr.mPort
        If Me.GetPortItem(PortNum) Is Nothing Then Return False
        objPort = colPorts(PortNum)
        Return (objPort.WaitMutex)
    End Function

    Public Sub ReleaseCommMutex(ByVal PortNum As String)
        Dim objPort As clsRS232PortMgr.mPort
        If Me.GetPortItem(PortNum) Is Nothing Then Exit Sub
        objPort = colPorts(PortNum)
        objPort.ReleaseMutex()
    End Sub

    ''' <summary>
    ''' Takes and immediately gives back a reference, so the client count ends where it started.
    ''' </summary>
    Public Function PortExists(ByVal PortNum As Integer) As Boolean
        Dim objRS232 As clsRS232
        objRS232 = GetCommPortRef(CStr(PortNum))
        If objRS232 Is Nothing Then
            'Error can't open port - could be error on port or port does not exist
            Return False
        Else
            'Port exists - release it before returning
            objRS232 = Nothing
            ReleaseCommPortRef(CStr(PortNum))
            Return True
        End If
    End Function

    Public Function PortInUse(ByVal PortNum As Integer) As Boolean
        If PortExists(PortNum) = False Then Return False
        ' PortExists has already released its own reference, so an entry remains only when another
        ' client still holds the port.
        If Me.GetPortItem(CStr(PortNum)) Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' The Collection indexer throws for an unknown key; that case is turned into Nothing.
    ''' </summary>
    Private Function GetPortItem(ByVal Index As String) As clsRS232PortMgr.mPort
        Try
            Return colPorts(Index)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

End Class
