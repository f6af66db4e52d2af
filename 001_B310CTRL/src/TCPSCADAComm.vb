Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' Serves a TCP port on behalf of a clsSCADAPort, the socket twin of SerialSCADAComm. In Modbus
''' mode it speaks Modbus TCP: each request (MBAP header, unit id, function, data) is handed to the
''' port object as an RTU frame (unit id as the address, CRC added), and the reply goes back with
''' the same header. In AFS mode the bytes up to a carriage return are one request, answered as is.
''' Clients are served one at a time by a listener thread. The listener takes every address of the
''' machine, so a SCADA master on another computer reaches it.
''' </summary>
Friend Class TCPSCADAComm
    Implements IDisposable

    Private miPort As Integer
    Private msMode As String
    Private moPortObj As clsSCADAPort
    Private moListener As TcpListener
    Private mThread As Thread
    Private mbStop As Boolean
    Private moCRC As New clsB310ModbusSlv(Nothing)
    ''' <summary>
    ''' Set whenever a request is handed to the port object, cleared by the SCADA_Active getter.
    ''' </summary>
    Private CommActive As Boolean = False

    Public Sub New(ByVal Port As Integer, ByVal Mode As String, ByVal PortObj As clsSCADAPort)
        miPort = Port
        msMode = Mode
        moPortObj = PortObj
        StartListener()
    End Sub

    Public Property TCPMode() As String
        Get
            Return msMode
        End Get
        Set(ByVal Value As String)
            msMode = Value
        End Set
    End Property

    ''' <summary>
    ''' Read and clear, as SerialSCADAComm.SCADA_Active: True if a request came since the last read.
    ''' </summary>
    ReadOnly Property SCADA_Active() As Boolean
        Get
            SCADA_Active = CommActive
            CommActive = False
        End Get
    End Property

    ''' <summary>
    ''' Setting another port closes the listener and opens it on the new one.
    ''' </summary>
    Public Property TCPPort() As Integer
        Get
            Return miPort
        End Get
        Set(ByVal Value As Integer)
            If Value <> miPort Then
                StopListener()
                miPort = Value
                StartListener()
            End If
        End Set
    End Property

    Private Sub StartListener()
        Try
            mbStop = False
            moListener = New TcpListener(IPAddress.Any, miPort)
            moListener.Start()
            mThread = New Thread(AddressOf ListenThread)
            mThread.IsBackground = True
            mThread.Start()
        Catch ex As Exception
            moListener = Nothing
            ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.ToString & " " & ex.StackTrace)
        End Try
    End Sub

    Private Sub StopListener()
        mbStop = True
        Try
            If moListener IsNot Nothing Then moListener.Stop()
        Catch ex As Exception
        End Try
        If mThread IsNot Nothing Then mThread.Join(5000)
        mThread = Nothing
        moListener = Nothing
    End Sub

    Private Sub ListenThread()
        Do While Not mbStop
            Try
                Using oClient As TcpClient = moListener.AcceptTcpClient()
                    ServeClient(oClient)
                End Using
            Catch ex As Exception
                If Not mbStop Then ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.ToString & " " & ex.StackTrace)
            End Try
        Loop
    End Sub

    Private Sub ServeClient(ByVal oClient As TcpClient)
        Dim oStream As NetworkStream = oClient.GetStream()
        Dim abReq() As Byte
        Dim abResp() As Byte
        oClient.ReceiveTimeout = 1000
        Do While Not mbStop
            Try
                If msMode = "Modbus" Then
                    Dim abHead() As Byte = ReadBytes(oStream, 7)
                    If abHead Is Nothing Then Exit Do
                    Dim iLen As Integer = abHead(4) * 256 + abHead(5)
                    Dim abPdu() As Byte = ReadBytes(oStream, iLen - 1)
                    If abPdu Is Nothing Then Exit Do
                    ReDim abReq(iLen + 1)
                    abReq(0) = abHead(6)
                    Array.Copy(abPdu, 0, abReq, 1, abPdu.Length)
                    Dim abCRC(1) As Byte
                    moCRC.CalcCRC16(abReq, iLen, abCRC)
                    abReq(iLen) = abCRC(0)
                    abReq(iLen + 1) = abCRC(1)
                    CommActive = True
                    abResp = moPortObj.ProcessModMsg(abReq)
                    If abResp IsNot Nothing Then
                        Dim abOut(abResp.Length + 3) As Byte
                        Array.Copy(abHead, abOut, 4)
                        abOut(4) = CByte((abResp.Length - 2) \ 256)
                        abOut(5) = CByte((abResp.Length - 2) And 255)
                        Array.Copy(abResp, 0, abOut, 6, abResp.Length - 2)
                        oStream.Write(abOut, 0, abOut.Length)
                    End If
                ElseIf msMode = "AFS" Then
                    Dim lst As New List(Of Byte)
                    Dim iByte As Integer
                    Do
                        iByte = oStream.ReadByte()
                        If iByte < 0 Then Exit Do
                        lst.Add(CByte(iByte))
                    Loop Until iByte = 13
                    If iByte < 0 Then Exit Do
                    abReq = lst.ToArray()
                    If (abReq(0) = 85 Or abReq(0) = 117) And abReq.Length > 1 AndAlso (abReq(1) = 78 Or abReq(1) = 110) Then
                        moPortObj.UnLockAllControllers()
                    Else
                        CommActive = True
                        abResp = moPortObj.ProcessAFSMsg(abReq)
                        If abResp IsNot Nothing Then oStream.Write(abResp, 0, abResp.Length)
                    End If
                Else
                    Exit Do
                End If
            Catch ex As IO.IOException
                ' Read timeout: go round again, so that a stop request is seen.
                If Not oClient.Connected Then Exit Do
            End Try
        Loop
    End Sub

    ''' <summary>
    ''' Reads exactly Count bytes, or returns Nothing when the client closes the connection.
    ''' </summary>
    Private Function ReadBytes(ByVal oStream As NetworkStream, ByVal Count As Integer) As Byte()
        Dim ab(Math.Max(Count, 1) - 1) As Byte
        Dim iGot As Integer = 0
        Dim n As Integer
        If Count <= 0 Then Return Nothing
        Do While iGot < Count
            n = oStream.Read(ab, iGot, Count - iGot)
            If n <= 0 Then Return Nothing
            iGot += n
        Loop
        Return ab
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        StopListener()
        moPortObj = Nothing
    End Sub

End Class
