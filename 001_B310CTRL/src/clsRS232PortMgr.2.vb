Option Explicit On

' clsRS232PortMgr.cls      B310 Ctrl COM Port Mgr Class
''' <summary>
''' Keeps one clsRS232 per port number, shared by counted clients, with one mutex per port for
''' exclusive use.
''' </summary>
Public Class clsRS232PortMgr

    Private colPorts As New Collection

    ''' <summary>
    ''' Returns Nothing when the port cannot be opened. Each successful call counts one client, and
    ''' each must be matched by one ReleaseCommPortRef.
    ''' </summary>
    Public Function GetCommPortRef(ByVal PortNum As String) As clsRS232
        'this routine provides access to the requested comm port object.
        'the RS232 object is returned, and a data structure created to provide mutex
        'protected access to the RS232 class;
        Dim oRet As clsRS232

        Dim objPortRef As mPort
        Dim objRS232 As clsRS232

        objPortRef = GetPortItem(PortNum)
        If (objPortRef Is Nothing) Then
            'the port does not exist in the collection:
            objRS232 = New clsRS232
            Try
                'attempt to open the requested comm port; get a reference to the object
                objRS232.Port = CInt(PortNum)
                objRS232.BaudRate = 9600
                objRS232.DataBit = 8
                objRS232.StopBit = clsRS232.DataStopBit.STOPBIT_1
                objRS232.Parity = clsRS232.DataParity.PARITY_NONE
                objRS232.BufferSize = 256       '256 byte uart buffer length
                ' The port is opened only to prove it can be, then closed again, so the caller
                ' receives a closed object and opens it itself.
                objRS232.Open()
                If Not objRS232.IsOpen Then
                    'could not open the port
                    Return Nothing
                Else
                    'the comm port opened successfully:
                    objRS232.Close()
                End If
            Catch e As Exception
                'could not open the port
                Return Nothing
            End Try
            'create new mutex protected port object and add to collection
            objPortRef = New mPort
            objPortRef.objRS232 = objRS232
            objPortRef.ClientCount = 0
            ' The key is the port number text exactly as passed in, so later lookups must use the
            ' same text.
            colPorts.Add(objPortRef, Key:=PortNum)
        End If
        ' Counted on every call, including repeat calls from the same client.
        objPortRef.ClientCount += 1
        oRet = objPortRef.objRS232
        Return oRet
    End Function

    'this subroutine removes all access to the requested comm port object.
    'the RS232 object is closed if all clients have completed.
    Public Sub ReleaseCommPortRef(ByVal PortNum As String)
        Dim objPortRef As mPort
        objPortRef = GetPortItem(PortNum)
        If (objPortRef Is Nothing) Then Exit Sub
        With objPortRef
            .ClientCount -= 1
            ' The port is closed and dropped only when the last client releases it. Unknown ports
            ' are ignored.
            If .ClientCount <= 0 Then
                .objRS232.Close()
                .objRS232 = Nothing
                colPorts.Remove(PortNum)
            End If
        End With
    End Sub

    ''' <summary>
    ''' False means the port is not registered or the mutex was not obtained within 10 seconds.
    ''' </summary>
    Public Function WaitForCommMutex(ByVal PortNum As String) As Boolean
        Dim objPortRef As mPort
        Dim outVal As Boolean
        'wait for full access to comm port object
        objPortRef = GetPortItem(PortNum)
        If (objPortRef Is Nothing) Then Return False
        With objPortRef
            outVal = .WaitMutex()
        End With
        Return outVal
    End Function

    Public Sub ReleaseCommMutex(ByVal PortNum As String)
        Dim objPortRef As mPort
        'release the comm port object for access by others
        objPortRef = GetPortItem(PortNum)
        If (objPortRef Is Nothing) Then Exit Sub
        With objPortRef
            .ReleaseMutex()
        End With
    End Sub

    Public Function PortExists(ByVal PortNum As Int32) As Boolean
        Dim tmpPort As clsRS232
        tmpPort = Me.GetCommPortRef(CStr(PortNum))
        If (tmpPort Is Nothing) Then
            'port does not exist:
            Return False
        Else
            'comm port reference obtained, release it:
            tmpPort = Nothing
            ' The probe reference is released at once, so the client count ends where it started.
            Me.ReleaseCommPortRef(CStr(PortNum))
            Return True
        End If
    End Function
    ''' <summary>
    ''' If no client holds the port, the check in PortExists opens and closes it briefly.
    ''' </summary>
    Public Function PortInUse(ByVal PortNum As Int32) As Boolean
        'use this function to see if a serial port is currently in use within this
        'running application. If only one port object will ever be used, then this
        'function will return false
        If Not PortExists(PortNum) Then
            Return False
        End If
        If Not (GetPortItem(CStr(PortNum))) Is Nothing Then
            'the port is already in use:
            Return True
        Else
            'port is in existence, but not currently instantiated by this application
            Return False
        End If
    End Function

    ''' <summary>
    ''' Indexing a Collection with an absent key throws, and that is turned into Nothing here.
    ''' </summary>
    Private Function GetPortItem(ByVal Index As String) As mPort
        Dim ret As mPort
        Try
            ret = colPorts(Index)
        Catch e As Exception
            ret = Nothing
        End Try
        Return ret
    End Function

    Private Class mPort

        Private moRS232 As clsRS232
        Private mMutex As System.Threading.Mutex
        Private mClientCount As Int32 = 0

        Public Sub New()
            ' Unnamed, so this mutex only excludes threads within this process.
            mMutex = New System.Threading.Mutex
        End Sub

        Public Function WaitMutex() As Boolean
            Return mMutex.WaitOne(10000, False)
        End Function

        Public Sub ReleaseMutex()
            Try
                ' A mutex is owned by the thread that waited on it. A release from any other
                ' thread, or without a wait, throws and is ignored here.
                mMutex.ReleaseMutex()
            Catch e As Exception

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

        Public Property ClientCount() As Int32
            Get
                Return mClientCount
            End Get
            Set(ByVal Value As Int32)
                mClientCount = Value
            End Set
        End Property

    End Class
End Class
