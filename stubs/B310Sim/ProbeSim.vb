' Stand-in for a serial probe that clsSerialDevice polls per its .dcf driver file. The probe has one
' reading, which moves 10% of the way toward its target each 100 ms (with a little noise); both start
' at the value= option (default 7.00).
' ascii: a request is the text received up to CR or LF (or up to a 300 ms pause); control characters
'   (STX, ETX ...) are dropped. A text that starts with the command prefix (cmd= option, default "SP")
'   followed by a number sets the target and gets no reply. Any other text is answered with
'   "<text>=<reading>" CR LF, the reading with two decimals, e.g. request "PV?" CR -> "PV?=7.02" CR LF.
'   A .dcf for it: ReqString="PV?", ReqEndChar=CR, RcvStart="=, StartOffset=1, RcvEnd=CR, EndOffset=-1,
'   and for commands CmdString="SP", CmdEndChar=CR.
' modbus: a Modbus RTU slave (address from addr= option, default 1) with 65536 holding registers,
'   FC 3, 6 and 16; every write is stored. Registers 0/1 hold the reading (FLOAT, high word first),
'   2/3 the target (FLOAT, a write there moves the reading), 4 the reading rounded (one register).
'   A .dcf for it: Protocol=Modbus, DeviceAddress=1, ReqAddress=0, ReqDataType=FLOAT,
'   CmdAddress=2, CmdDataType=FLOAT.
Imports System.Text
Imports System.Threading

Friend Class ProbeSim
    Inherits ModbusSlaveSim

    Const REG_READING As Integer = 0
    Const REG_TARGET As Integer = 2
    Const REG_READING_INT As Integer = 4

    Private mRegs(65535) As UShort
    Private mSlaveAddr As Integer
    Private mCmdPrefix As String
    Private mReading As Single
    Private mTarget As Single
    Private mRnd As New Random()
    Private mLock As New Object

    Public Sub New(ByVal Port As SimPort, ByVal StartValue As Single, ByVal SlaveAddr As Integer, ByVal CmdPrefix As String)
        mPort = Port
        mReading = StartValue
        mTarget = StartValue
        mSlaveAddr = SlaveAddr
        mCmdPrefix = CmdPrefix
        SingleToRegs(mTarget, mRegs(REG_TARGET), mRegs(REG_TARGET + 1))
        StepReading()
        Dim thrdSim As New Thread(AddressOf SimThread)
        thrdSim.IsBackground = True
        thrdSim.Start()
    End Sub

    Private Sub SimThread()
        Do
            Thread.Sleep(100)
            StepReading()
        Loop
    End Sub

    Private Sub StepReading()
        SyncLock mLock
            mReading += (mTarget - mReading) * 0.1F + CSng((mRnd.NextDouble() - 0.5) * 0.02)
            SingleToRegs(mReading, mRegs(REG_READING), mRegs(REG_READING + 1))
            mRegs(REG_READING_INT) = CUShort(Math.Max(0, Math.Min(65535, Math.Round(mReading))))
        End SyncLock
    End Sub

    '--- ASCII probe
    Public Sub ServeAscii()
        Dim sbLine As New StringBuilder
        Dim iByte As Integer
        Do
            iByte = mPort.ReadByte(If(sbLine.Length = 0, -1, 300))
            If iByte = 10 Or iByte = 13 Or iByte < 0 Then
                If sbLine.Length > 0 Then ProcessAscii(sbLine.ToString())
                sbLine.Length = 0
            ElseIf iByte >= 32 Then
                sbLine.Append(Chr(iByte))
            End If
        Loop
    End Sub

    Private Sub ProcessAscii(ByVal Text As String)
        Dim sRest As String
        Dim fValue As Single
        If mCmdPrefix <> "" AndAlso Text.StartsWith(mCmdPrefix) Then
            sRest = Text.Substring(mCmdPrefix.Length).Trim()
            If Single.TryParse(sRest, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, fValue) Then
                SyncLock mLock
                    mTarget = fValue
                    SingleToRegs(mTarget, mRegs(REG_TARGET), mRegs(REG_TARGET + 1))
                End SyncLock
                Console.WriteLine("probe: " & Text & " -> target " & fValue)
                Exit Sub
            End If
        End If
        Dim sReply As String = Text & "=" & mReading.ToString("F2", Globalization.CultureInfo.InvariantCulture)
        Console.WriteLine("probe: " & Text & " -> " & sReply)
        mPort.Write(Encoding.ASCII.GetBytes(sReply & vbCr & vbLf))
    End Sub

    '--- Modbus probe
    Protected Overrides Function HasAddress(ByVal SlaveAddr As Integer) As Boolean
        Return SlaveAddr = mSlaveAddr
    End Function

    Protected Overrides ReadOnly Property NumRegisters() As Integer
        Get
            Return 65536
        End Get
    End Property

    Protected Overrides Function ReadRegister(ByVal SlaveAddr As Integer, ByVal RegAddr As Integer) As UShort
        SyncLock mLock
            Return mRegs(RegAddr)
        End SyncLock
    End Function

    Protected Overrides Sub WriteRegister(ByVal SlaveAddr As Integer, ByVal RegAddr As Integer, ByVal Value As UShort)
        SyncLock mLock
            mRegs(RegAddr) = Value
            If RegAddr = REG_TARGET Or RegAddr = REG_TARGET + 1 Then mTarget = RegsToSingle(mRegs(REG_TARGET), mRegs(REG_TARGET + 1))
        End SyncLock
        Console.WriteLine("probe: reg " & RegAddr & " = " & Value)
    End Sub
End Class
