Imports System.IO.Ports
Imports System.Threading

''' <summary>
''' One serial port with flag-style I/O. The port is "COM" and the port number; on a host without
''' COM ports, a device (or a pty made by socat) linked under that name in the working folder is
''' opened instead. Read blocks until Bytes2Read bytes arrive or Timeout (ms) passes and then sets
''' exactly one of CommRcvFlag, CommTimeoutFlag or CommErrorFlag; the caller clears the flags.
''' ReceiveData holds the bytes taken by the last Read or ReadUARTBuffer, or Nothing when none came.
''' </summary>
Public Class clsRS232

    Public Enum DataParity As Integer
        PARITY_NONE = 0
        PARITY_ODD = 1
        PARITY_EVEN = 2
        PARITY_MARK = 3
    End Enum

    Public Enum DataStopBit As Integer
        STOPBIT_1 = 1
        STOPBIT_2 = 2
    End Enum

    Private mPort As SerialPort
    Private miPort As Integer
    Private miBaudRate As Integer = 9600
    Private miDataBit As Integer = 8
    Private meStopBit As DataStopBit = DataStopBit.STOPBIT_1
    Private meParity As DataParity = DataParity.PARITY_NONE
    Private miBufferSize As Integer = 512
    Private miTimeout As Integer = 1000
    Private miBytes2Read As Integer = 1
    Private mabTxData() As Byte
    Private mabRxData() As Byte
    Private mbSoftRTS As Boolean
    Private mbRts As Boolean
    Private mbDtr As Boolean

    Public Property CommRcvFlag As Boolean
    Public Property CommTimeoutFlag As Boolean
    Public Property CommErrorFlag As Boolean
    Public Property CommTxDoneFlag As Boolean

    Public Property Port() As Integer
        Get
            Return miPort
        End Get
        Set(ByVal Value As Integer)
            miPort = Value
        End Set
    End Property

    Public Property BaudRate() As Integer
        Get
            Return miBaudRate
        End Get
        Set(ByVal Value As Integer)
            miBaudRate = Value
        End Set
    End Property

    Public Property DataBit() As Integer
        Get
            Return miDataBit
        End Get
        Set(ByVal Value As Integer)
            miDataBit = Value
        End Set
    End Property

    Public Property StopBit() As DataStopBit
        Get
            Return meStopBit
        End Get
        Set(ByVal Value As DataStopBit)
            meStopBit = Value
        End Set
    End Property

    Public Property Parity() As DataParity
        Get
            Return meParity
        End Get
        Set(ByVal Value As DataParity)
            meParity = Value
        End Set
    End Property

    Public Property BufferSize() As Integer
        Get
            Return miBufferSize
        End Get
        Set(ByVal Value As Integer)
            miBufferSize = Value
        End Set
    End Property

    ''' <summary>
    ''' Milliseconds Read waits for its bytes.
    ''' </summary>
    Public Property Timeout() As Integer
        Get
            Return miTimeout
        End Get
        Set(ByVal Value As Integer)
            miTimeout = Value
        End Set
    End Property

    Public Property Bytes2Read() As Integer
        Get
            Return miBytes2Read
        End Get
        Set(ByVal Value As Integer)
            miBytes2Read = Value
        End Set
    End Property

    Public Property TransmitData() As Byte()
        Get
            Return mabTxData
        End Get
        Set(ByVal Value As Byte())
            mabTxData = Value
        End Set
    End Property

    Public ReadOnly Property ReceiveData() As Byte()
        Get
            Return mabRxData
        End Get
    End Property

    ''' <summary>
    ''' When set, RTS is raised by software for the length of each transmit.
    ''' </summary>
    Public Property SoftRTS() As Boolean
        Get
            Return mbSoftRTS
        End Get
        Set(ByVal Value As Boolean)
            mbSoftRTS = Value
        End Set
    End Property

    Public Property Rts() As Boolean
        Get
            Return mbRts
        End Get
        Set(ByVal Value As Boolean)
            mbRts = Value
            If IsOpen Then mPort.RtsEnable = Value
        End Set
    End Property

    Public Property Dtr() As Boolean
        Get
            Return mbDtr
        End Get
        Set(ByVal Value As Boolean)
            mbDtr = Value
            If IsOpen Then mPort.DtrEnable = Value
        End Set
    End Property

    Public ReadOnly Property IsOpen() As Boolean
        Get
            Return mPort IsNot Nothing AndAlso mPort.IsOpen
        End Get
    End Property

    Public Sub Open(ByVal Port As Integer, ByVal Baud As Integer, ByVal DataBits As Integer, ByVal Parity As DataParity, ByVal StopBits As DataStopBit, ByVal BufferSize As Integer)
        miPort = Port
        miBaudRate = Baud
        miDataBit = DataBits
        meParity = Parity
        meStopBit = StopBits
        miBufferSize = BufferSize
        Open()
    End Sub

    ''' <summary>
    ''' Opens (or reopens after Close) with the current settings. A port that cannot be opened is
    ''' logged and left closed, so callers test IsOpen.
    ''' </summary>
    Public Sub Open()
        Close()
        Try
            mPort = New SerialPort("COM" & CStr(miPort), miBaudRate)
            mPort.DataBits = miDataBit
            Select Case meParity
                Case DataParity.PARITY_ODD : mPort.Parity = IO.Ports.Parity.Odd
                Case DataParity.PARITY_EVEN : mPort.Parity = IO.Ports.Parity.Even
                Case DataParity.PARITY_MARK : mPort.Parity = IO.Ports.Parity.Mark
                Case Else : mPort.Parity = IO.Ports.Parity.None
            End Select
            mPort.StopBits = If(meStopBit = DataStopBit.STOPBIT_2, StopBits.Two, StopBits.One)
            If miBufferSize > 0 Then mPort.ReadBufferSize = Math.Max(miBufferSize, 4096)
            mPort.Handshake = Handshake.None
            mPort.Open()
            CommErrorFlag = False
        Catch ex As Exception
            mPort = Nothing
            ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, "COM" & CStr(miPort) & " open failed: " & ex.Message)
        End Try
    End Sub

    Public Sub Close()
        Try
            If mPort IsNot Nothing Then mPort.Close()
        Catch ex As Exception
        End Try
        mPort = Nothing
    End Sub

    Public Sub ClearInputBuffer()
        Try
            If IsOpen Then mPort.DiscardInBuffer()
        Catch ex As Exception
            CommErrorFlag = True
        End Try
    End Sub

    ''' <summary>
    ''' Waits for Bytes2Read bytes. On a timeout ReceiveData holds whatever part arrived, or Nothing.
    ''' </summary>
    Public Sub Read()
        Dim abBuf(Math.Max(miBytes2Read, 1) - 1) As Byte
        Dim iCount As Integer = 0
        Dim dtEnd As Date = Now.AddMilliseconds(miTimeout)
        mabRxData = Nothing
        Try
            If Not IsOpen Then Throw New InvalidOperationException("Port not open")
            Do While iCount < miBytes2Read
                If mPort.BytesToRead > 0 Then
                    iCount += mPort.Read(abBuf, iCount, Math.Min(mPort.BytesToRead, miBytes2Read - iCount))
                ElseIf Now >= dtEnd Then
                    Exit Do
                Else
                    Thread.Sleep(2)
                End If
            Loop
            If iCount > 0 Then
                ReDim Preserve abBuf(iCount - 1)
                mabRxData = abBuf
            End If
            If iCount >= miBytes2Read Then
                CommRcvFlag = True
            Else
                CommTimeoutFlag = True
            End If
        Catch ex As Exception
            CommErrorFlag = True
        End Try
    End Sub

    ''' <summary>
    ''' Takes at most Bytes2Read bytes that are already buffered, without waiting.
    ''' </summary>
    Public Sub ReadUARTBuffer()
        mabRxData = Nothing
        Try
            If Not IsOpen Then Exit Sub
            Dim iAvail As Integer = Math.Min(mPort.BytesToRead, miBytes2Read)
            If iAvail > 0 Then
                Dim abBuf(iAvail - 1) As Byte
                Dim iCount As Integer = mPort.Read(abBuf, 0, iAvail)
                ReDim Preserve abBuf(iCount - 1)
                mabRxData = abBuf
                CommRcvFlag = True
            End If
        Catch ex As Exception
            CommErrorFlag = True
        End Try
    End Sub

    Public Sub Write()
        Try
            If Not IsOpen Then Throw New InvalidOperationException("Port not open")
            If mabTxData Is Nothing Then Exit Sub
            If mbSoftRTS Then mPort.RtsEnable = True
            mPort.Write(mabTxData, 0, mabTxData.Length)
            If mbSoftRTS Then
                ' Holds RTS until the last character has left the wire.
                Thread.Sleep(CInt(Math.Ceiling(mabTxData.Length * 10000.0 / Math.Max(miBaudRate, 1))) + 1)
                mPort.RtsEnable = mbRts
            End If
            CommTxDoneFlag = True
        Catch ex As Exception
            CommErrorFlag = True
        End Try
    End Sub

    ''' <summary>
    ''' Sends one character; Tag names the sender in the log when the write fails.
    ''' </summary>
    Public Sub WriteSingleChar(ByVal Value As Byte, ByVal Tag As String)
        Try
            If Not IsOpen Then Throw New InvalidOperationException("Port not open")
            mPort.Write(New Byte() {Value}, 0, 1)
            CommTxDoneFlag = True
        Catch ex As Exception
            CommErrorFlag = True
            ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, Tag & " write failed: " & ex.Message)
        End Try
    End Sub

End Class
