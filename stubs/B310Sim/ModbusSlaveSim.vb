' Stand-in part: the Modbus RTU slave side of the B310 controllers and of a Modbus serial probe.
' Requests are framed by length (fc 3 and 6 are 8 bytes, fc 16 is 9 + byte count), checked with the
' Modbus CRC16 (poly &HA001, init &HFFFF, low byte first) and answered with normal or exception replies.
' Floats take two registers, IEEE-754, high word first.
Friend MustInherit Class ModbusSlaveSim
    Protected mPort As SimPort

    ''' <summary>
    ''' True when this device answers the slave address.
    ''' </summary>
    Protected MustOverride Function HasAddress(ByVal SlaveAddr As Integer) As Boolean
    Protected MustOverride ReadOnly Property NumRegisters() As Integer
    Protected MustOverride Function ReadRegister(ByVal SlaveAddr As Integer, ByVal RegAddr As Integer) As UShort
    Protected MustOverride Sub WriteRegister(ByVal SlaveAddr As Integer, ByVal RegAddr As Integer, ByVal Value As UShort)

    ''' <summary>
    ''' Reads and answers requests for ever.
    ''' </summary>
    Public Sub Serve()
        Dim baFrame() As Byte
        Dim baReply() As Byte
        Do
            baFrame = ReadFrame()
            If baFrame Is Nothing Then Continue Do
            If Not HasAddress(baFrame(0)) Then Continue Do
            baReply = ProcessFrame(baFrame)
            If Not baReply Is Nothing Then mPort.Write(AppendCRC(baReply))
        Loop
    End Sub

    ''' <summary>
    ''' One whole request with a good CRC, or Nothing after a bad or broken one.
    ''' </summary>
    Private Function ReadFrame() As Byte()
        Dim lstFrame As New List(Of Byte)
        Dim iByte As Integer
        Dim iLen As Integer = 8
        Do While lstFrame.Count < iLen
            iByte = mPort.ReadByte(If(lstFrame.Count = 0, -1, 500))
            If iByte < 0 Then Return Nothing                     'Frame broken off
            lstFrame.Add(CByte(iByte))
            If lstFrame.Count = 2 AndAlso lstFrame(1) <> 3 AndAlso lstFrame(1) <> 6 AndAlso lstFrame(1) <> 16 Then
                'Unknown function: its length is unknown, so take what comes and reject it
                mPort.Drain(50)
                If HasAddress(lstFrame(0)) Then mPort.Write(AppendCRC(New Byte() {lstFrame(0), lstFrame(1) Or &H80, 1}))
                Return Nothing
            End If
            If lstFrame.Count = 7 AndAlso lstFrame(1) = 16 Then iLen = 9 + lstFrame(6)
        Loop
        Dim baFrame() As Byte = lstFrame.ToArray()
        Dim usCRC As UShort = CRC16(baFrame, iLen - 2)
        If baFrame(iLen - 2) <> (usCRC And &HFF) Or baFrame(iLen - 1) <> (usCRC >> 8) Then
            mPort.Drain(50)
            Return Nothing
        End If
        Return baFrame
    End Function

    Private Function ProcessFrame(ByVal Frame() As Byte) As Byte()
        Dim iSlave As Integer = Frame(0)
        Dim iFunc As Integer = Frame(1)
        Dim iReg As Integer = Frame(2) * 256 + Frame(3)
        Dim iCnt As Integer = Frame(4) * 256 + Frame(5)
        Dim baReply() As Byte

        Select Case iFunc
            Case 3
                If iCnt < 1 Or iCnt > 125 Then Return ExceptionReply(Frame, 3)
                If iReg + iCnt > NumRegisters Then Return ExceptionReply(Frame, 2)
                ReDim baReply(2 + iCnt * 2)
                baReply(0) = iSlave
                baReply(1) = 3
                baReply(2) = iCnt * 2
                For i As Integer = 0 To iCnt - 1
                    Dim usValue As UShort = ReadRegister(iSlave, iReg + i)
                    baReply(3 + i * 2) = usValue >> 8
                    baReply(4 + i * 2) = usValue And &HFF
                Next
                Return baReply
            Case 6
                If iReg >= NumRegisters Then Return ExceptionReply(Frame, 2)
                WriteRegister(iSlave, iReg, CUShort(iCnt))          'Bytes 4-5 hold the value
                Return Frame.Take(6).ToArray()
            Case Else '16
                If iCnt < 1 Or iCnt > 123 Or Frame(6) <> iCnt * 2 Then Return ExceptionReply(Frame, 3)
                If iReg + iCnt > NumRegisters Then Return ExceptionReply(Frame, 2)
                For i As Integer = 0 To iCnt - 1
                    WriteRegister(iSlave, iReg + i, CUShort(Frame(7 + i * 2) * 256 + Frame(8 + i * 2)))
                Next
                Return Frame.Take(6).ToArray()
        End Select
    End Function

    Private Function ExceptionReply(ByVal Frame() As Byte, ByVal Code As Byte) As Byte()
        Return New Byte() {Frame(0), Frame(1) Or &H80, Code}
    End Function

    Private Function AppendCRC(ByVal Data() As Byte) As Byte()
        Dim usCRC As UShort = CRC16(Data, Data.Length)
        Dim baOut(Data.Length + 1) As Byte
        Data.CopyTo(baOut, 0)
        baOut(Data.Length) = usCRC And &HFF
        baOut(Data.Length + 1) = usCRC >> 8
        Return baOut
    End Function

    Private Shared Function CRC16(ByVal Data() As Byte, ByVal Length As Integer) As UShort
        Dim iCRC As Integer = &HFFFF
        For i As Integer = 0 To Length - 1
            iCRC = iCRC Xor Data(i)
            For iBit As Integer = 1 To 8
                If (iCRC And 1) <> 0 Then
                    iCRC = (iCRC >> 1) Xor &HA001
                Else
                    iCRC = iCRC >> 1
                End If
            Next
        Next
        Return CUShort(iCRC)
    End Function

    ''' <summary>
    ''' Float from two registers, high word first.
    ''' </summary>
    Protected Shared Function RegsToSingle(ByVal HighWord As UShort, ByVal LowWord As UShort) As Single
        Return BitConverter.ToSingle(BitConverter.GetBytes(CInt(HighWord) << 16 Or LowWord), 0)
    End Function

    Protected Shared Sub SingleToRegs(ByVal Value As Single, ByRef HighWord As UShort, ByRef LowWord As UShort)
        Dim iBits As Integer = BitConverter.ToInt32(BitConverter.GetBytes(Value), 0)
        HighWord = CUShort((iBits >> 16) And &HFFFF)
        LowWord = CUShort(iBits And &HFFFF)
    End Sub
End Class
