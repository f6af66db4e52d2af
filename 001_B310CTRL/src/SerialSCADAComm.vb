Imports System.Threading

''' <summary>
''' Serves one serial port on behalf of a clsSCADAPort. It opens the port with settings for the
''' current mode, starts one background worker for that mode, and passes each complete request it
''' gathers to the port object's AFS or Modbus handler, writing back any reply. The worker and the
''' property setters share the RS-232 object and the StopThrd flag, so every reconfiguration follows
''' the same order: stop the worker, wait for it, close the port, then reopen through OpenComm.
''' </summary>
Friend Class SerialSCADAComm
    Implements IDisposable

    ''' <summary>
    ''' Copied to the RS-232 object on every OpenComm and whenever SoftRTS is set, so the choice
    ''' survives a port change or a mode change.
    ''' </summary>
    Private mbSoftRTS As Boolean = True


    Private miBaudRate As Integer
    Private miCommPort As Integer
    Private miBytesToRead As Integer
    ''' <summary>
    ''' Scratch buffers shared by the worker loops; mabTmpBuff also receives each reply from the
    ''' port object before it is transmitted.
    ''' </summary>
    Private mabRcvBuff() As Byte
    Private mabTmpBuff() As Byte
    Private ByteCount As Integer
    ''' <summary>
    ''' The single serial connection. Only one worker runs at a time, so that worker owns reads and
    ''' writes while the setters only close and reopen the port.
    ''' </summary>
    Private objRS232 As clsRS232
    ''' <summary>
    ''' Parses requests and builds replies; this class handles only framing and transport.
    ''' </summary>
    Private moPortObj As clsSCADAPort
    Private msMode As String
    ''' <summary>
    ''' At most one of these two threads is running, chosen by msMode in OpenComm. The field of the
    ''' idle mode stays Nothing, and the shutdown code tests both.
    ''' </summary>
    Private AFSThrd As System.Threading.Thread
    Private ModbusThrd As Thread
    ''' <summary>
    ''' Holds one of the strings "Highest" or "Above Normal"; any other value means Normal. It sets
    ''' both the thread priority and the sleep length between polls in the worker loops.
    ''' </summary>
    Private mThreadPriority As String

    ''' <summary>
    ''' Written by the setters and Dispose, and read by the worker at the top of each pass. OpenComm
    ''' sets it back to False only after the port has opened.
    ''' </summary>
    Private StopThrd As Boolean
    ''' <summary>
    ''' Set by a worker whenever it hands a message to the port object, and cleared by the
    ''' SCADA_Active getter.
    ''' </summary>
    Private CommActive As Boolean = False
    ''' <summary>
    ''' When True, ModbusThread2 throws on every pass so that its recovery path runs.
    ''' </summary>
    Private ErrTrig As Boolean = False

    ''' <summary>
    ''' Changing the port always reopens it, even when the new number equals the old one, because
    ''' the setter never compares the two values.
    ''' </summary>
    Public Property CommPort() As Integer
        Get
            Return miCommPort
        End Get
        Set(ByVal Value As Integer)
            Try
                ' Out-of-range numbers are not rejected; both 0 and 150 become 99, so a bad value
                ' reopens on port 99 rather than keeping the old port.
                If Value < 1 Then Value = 99
                If Value > 99 Then Value = 99
                miCommPort = Value
                ' The worker must stop before Close, or it would go on reading a closed port. Each
                ' Join waits up to 10 s, so this setter can block its caller for up to 20 s.
                If objRS232.IsOpen Then
                    StopThrd = True
                    If AFSThrd IsNot Nothing Then
                        AFSThrd.Join(10000)
                    End If
                    AFSThrd = Nothing
                    If ModbusThrd IsNot Nothing Then
                        ModbusThrd.Join(10000)
                    End If
                    ModbusThrd = Nothing
                    objRS232.Close()
                End If
                ' Runs even when the port was not open before, so setting CommPort also retries a
                ' port that failed to open earlier.
                OpenComm()
            Catch ex As Exception
                ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.ToString & " " & ex.StackTrace)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Changes only the RS-232 object's flag and does not reopen the port; OpenComm applies the
    ''' value again on the next open.
    ''' </summary>
    Public Property SoftRTS() As Boolean
        Get
            Return Me.mbSoftRTS
        End Get
        Set(ByVal Value As Boolean)
            Try
                Me.mbSoftRTS = Value
                ' The null check lets the value be stored before the RS-232 object exists, and
                ' after Dispose has released it.
                If Me.objRS232 IsNot Nothing Then
                    Me.objRS232.SoftRTS = Me.mbSoftRTS
                End If
            Catch ex As Exception
                ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.ToString & " " & ex.StackTrace)
            End Try
        End Set
    End Property
    ''' <summary>
    ''' A read-and-clear getter: it returns True only if a message was processed since the previous
    ''' read. A caller that polls every 5 s therefore learns whether traffic arrived in that 5 s
    ''' window.
    ''' </summary>
    ReadOnly Property SCADA_Active() As Boolean
        Get
            Dim retv As Boolean = CommActive
            CommActive = False
            Return retv
        End Get
    End Property

    ''' <summary>
    ''' Only the exact strings "AFS" and "Modbus" are acted on. Setting the current mode again, or
    ''' any other string, leaves msMode and the port as they were.
    ''' </summary>
    Property SCADAMode() As String
        Get
            Return msMode
        End Get
        Set(ByVal Value As String)
            Try
                ' Because of this test, a mode string that is neither value can never be stored
                ' through the setter, though the constructor accepts any string.
                If (Value = "AFS" And msMode <> "AFS") Or (Value = "Modbus" And msMode <> "Modbus") Then
                    msMode = Value
                    If objRS232.IsOpen Then
                        StopThrd = True
                        If AFSThrd IsNot Nothing Then
                            AFSThrd.Join(10000)
                        End If
                        AFSThrd = Nothing
                        If ModbusThrd IsNot Nothing Then
                            ModbusThrd.Join(10000)
                        End If
                        ModbusThrd = Nothing
                        objRS232.Close()
                    End If
                    OpenComm()
                End If
            Catch ex As Exception
                ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.ToString & " " & ex.StackTrace)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Unlike CommPort and SCADAMode, this setter has no Try block, so an exception from Join,
    ''' Close or OpenComm reaches the caller.
    ''' </summary>
    Property ThreadPriority() As String
        Get
            Return Me.mThreadPriority
        End Get
        Set(ByVal Value As String)
            If Me.mThreadPriority <> Value Then
                Me.mThreadPriority = Value
                ' A new priority takes effect only through a restart, because OpenComm sets the
                ' priority before Start and the loops read the string for their sleep times.
                If Me.objRS232 IsNot Nothing Then
                    If objRS232.IsOpen Then
                        StopThrd = True
                        If Me.AFSThrd IsNot Nothing Then
                            Me.AFSThrd.Join(10000)
                        End If
                        Me.AFSThrd = Nothing
                        If ModbusThrd IsNot Nothing Then
                            ModbusThrd.Join(10000)
                        End If
                        ModbusThrd = Nothing
                        Me.objRS232.Close()
                    End If
                    OpenComm()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Opens the port and starts the worker at once. Failures are logged and swallowed, so the
    ''' object can exist with a closed port; setting CommPort or SCADAMode later retries the open.
    ''' </summary>
    Public Sub New(ByVal iCommPort As Integer, ByVal sSCADAMode As String, ByVal oPort As clsSCADAPort)
        Try
            msMode = sSCADAMode
            moPortObj = oPort
            miCommPort = iCommPort
            objRS232 = New clsRS232
            AFSThrd = Nothing
            ModbusThrd = Nothing
            ' The default priority, which gives the middle sleep times: 75 ms per pass in AFS
            ' mode, and 35 or 75 ms in Modbus mode.
            Me.mThreadPriority = "Above Normal"

            OpenComm()

        Catch ex As Exception
            ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.ToString & " " & ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Lets the caller force the Modbus worker into its exception handler until the flag is
    ''' cleared. The AFS worker never reads the flag.
    ''' </summary>
    Public Sub TriggerModbusError(ByVal Val As Boolean)
        ErrTrig = Val
    End Sub
    ''' <summary>
    ''' Opens the port with fixed settings for the current mode, then starts the matching worker.
    ''' Callers must have stopped and joined the old worker first, because this method overwrites
    ''' the thread fields without waiting.
    ''' </summary>
    Private Sub OpenComm()
        Try
            ' Applied before Open so that the RS-232 object has the current SoftRTS value when the
            ' port opens.
            Me.objRS232.SoftRTS = Me.mbSoftRTS
            Try
                ' AFS runs at 9600 baud, 8 data bits, even parity and 1 stop bit; Modbus at 19200
                ' baud, 8 data bits, no parity and 1 stop bit. Any other mode string opens
                ' nothing, and so no worker starts.
                If msMode = "AFS" Then
                    objRS232.Open(miCommPort, 9600, 8, clsRS232.DataParity.PARITY_EVEN, clsRS232.DataStopBit.STOPBIT_1, 256)
                ElseIf msMode = "Modbus" Then
                    objRS232.Open(miCommPort, 19200, 8, clsRS232.DataParity.PARITY_NONE, clsRS232.DataStopBit.STOPBIT_1, 256)
                End If
            Catch ex As Exception
                ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.ToString & " " & ex.StackTrace)
            End Try

            ' A worker starts only on an open port, so a failed open leaves both thread fields as
            ' they were and StopThrd as the caller set it.
            If objRS232.IsOpen Then
                'comm cfg change, so restart thread
                AFSThrd = Nothing
                ModbusThrd = Nothing
                ' Must be cleared before Start, or the new worker's loop condition would see the
                ' True left by the setter and exit at once.
                StopThrd = False
                If msMode = "AFS" Then
                    ' The AFS worker's priority is taken from the mPriority string: "Highest" maps
                    ' to Highest, "Above Normal" to AboveNormal, and anything else to Normal. The
                    ' Modbus branch below maps it the same way.
                    AFSThrd = New System.Threading.Thread(AddressOf AFsThread2)
                    If Me.mThreadPriority = "Highest" Then
                        Me.AFSThrd.Priority = System.Threading.ThreadPriority.Highest
                    ElseIf Me.mThreadPriority = "Above Normal" Then
                        Me.AFSThrd.Priority = System.Threading.ThreadPriority.AboveNormal
                    Else
                        Me.AFSThrd.Priority = System.Threading.ThreadPriority.Normal
                    End If
                    AFSThrd.Start()
                ElseIf msMode = "Modbus" Then
                    ModbusThrd = New System.Threading.Thread(AddressOf ModbusThread2)
                    If Me.mThreadPriority = "Highest" Then
                        Me.ModbusThrd.Priority = System.Threading.ThreadPriority.Highest
                    ElseIf Me.mThreadPriority = "Above Normal" Then
                        Me.ModbusThrd.Priority = System.Threading.ThreadPriority.AboveNormal
                    Else
                        Me.ModbusThrd.Priority = System.Threading.ThreadPriority.Normal
                    End If
                    ModbusThrd.Start()
                End If
            End If
        Catch ex As Exception
            ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.ToString & " " & ex.StackTrace)
        End Try
    End Sub

#Region "Original Thread"
    Private Sub AFSThread()
        ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.INFO, clsQUAVOVEXEventLogger.LogTargets.FILE, "Starting AFS Thread")
        objRS232.Timeout = 10000
        objRS232.ClearInputBuffer()
        Do
            Try
                objRS232.Timeout = 3000
                objRS232.CommTimeoutFlag = False
                objRS232.CommErrorFlag = False
                objRS232.Bytes2Read = 2
                objRS232.Read()
                If objRS232.CommTimeoutFlag Then
                    ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "AFS Comm Waiting")
                    'Time Out waiting for Header Message
                    If StopThrd Then
                        Exit Do
                    End If
                    objRS232.ClearInputBuffer()
                    Continue Do
                ElseIf objRS232.CommErrorFlag Then
                    ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "AFS Comm Error")
                    'Some kind of comm error, 
                    objRS232.ClearInputBuffer()
                    Continue Do
                ElseIf Not objRS232.CommRcvFlag Then
                    ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "AFS Unknown Event")
                    'Unknown Event, just break out right now.
                    objRS232.ClearInputBuffer()
                    Continue Do
                End If
                'if we get to here the message was probably receive ok.
                'should have at least 2 character in the input buffer
                objRS232.CommRcvFlag = False
                objRS232.CommTimeoutFlag = False
                mabTmpBuff = objRS232.ReceiveData
                ByteCount = UBound(mabTmpBuff) + 1
                If ByteCount <> 2 Then
                    ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "AFS Received bad byte count.")
                    'we got here and have less or more than two bytes in the receive buffer 
                    'so we are out of sync with the port
                    mabTmpBuff = Nothing
                    mabRcvBuff = Nothing
                    ByteCount = 0
                    objRS232.ClearInputBuffer()
                ElseIf (mabTmpBuff(0) = 85 Or mabTmpBuff(0) = 117) And (mabTmpBuff(1) = 78 Or mabTmpBuff(1) = 110) Then
                    'check if this is the UNlock all controllers command
                    moPortObj.UnLockAllControllers()
                ElseIf mabTmpBuff(1) = 82 Or mabTmpBuff(1) = 76 Then
                    'Messages that just need th eID 'RM, or LD msgs
                    mabRcvBuff = New Byte(3) {}
                    mabRcvBuff(0) = mabTmpBuff(0)
                    mabRcvBuff(1) = mabTmpBuff(1)
                    objRS232.Timeout = 500
                    objRS232.Bytes2Read = 2
                    objRS232.Read()

                    If objRS232.CommTimeoutFlag Then
                        ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "AFS mid msg timeout")
                        'Time Out waiting for Second part
                        mabRcvBuff = Nothing
                        ByteCount = 0
                        objRS232.CommTimeoutFlag = False
                    ElseIf objRS232.CommErrorFlag Then
                        ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "AFS mid msg error")
                        'Some kind of comm error, flush the buffer and ignore
                        mabRcvBuff = Nothing
                        ByteCount = 0
                        objRS232.CommErrorFlag = False
                        objRS232.ClearInputBuffer()
                    ElseIf Not objRS232.CommRcvFlag Then
                        ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "AFS mid msg Unk Event")
                        'Unknown Event, nothing we can do but clear the buffer.
                        mabRcvBuff = Nothing
                        ByteCount = 0
                        objRS232.CommErrorFlag = False
                        objRS232.CommTimeoutFlag = False
                        objRS232.ClearInputBuffer()
                    Else
                        'We should have the second part of the message now
                        objRS232.CommRcvFlag = False
                        mabTmpBuff = objRS232.ReceiveData
                        If UBound(mabTmpBuff) = 1 Then
                            CommActive = True
                            mabRcvBuff(2) = mabTmpBuff(0)
                            mabRcvBuff(3) = mabTmpBuff(1)
                            ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "AFS Process Message")
                            mabTmpBuff = moPortObj.ProcessAFSMsg(mabRcvBuff)
                            If Not mabTmpBuff Is Nothing Then
                                'Write the response 
                                objRS232.TransmitData = mabTmpBuff
                                objRS232.Timeout = 500
                                ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "AFS Send Message")
                                objRS232.Write()
                                objRS232.CommTxDoneFlag = False
                                objRS232.CommTimeoutFlag = False
                            End If
                        End If
                    End If
                ElseIf mabTmpBuff(1) = 77 Then
                    'Command Messages - Send the data portion of the msg
                    mabRcvBuff = New Byte(81) {}
                    mabRcvBuff(0) = mabTmpBuff(0)
                    mabRcvBuff(1) = mabTmpBuff(1)
                    objRS232.Timeout = 1000
                    objRS232.Bytes2Read = 80
                    objRS232.Read()
                    If objRS232.CommTimeoutFlag Then
                        ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "AFS mid cmd Timeout")
                        'Time Out waiting for Second part
                        mabRcvBuff = Nothing
                        ByteCount = 0
                        objRS232.CommTimeoutFlag = False
                        objRS232.ClearInputBuffer()
                    ElseIf objRS232.CommErrorFlag Then
                        ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "AFS mid cmd Error")
                        'Some kind of comm error, flush the buffer and ignore
                        mabRcvBuff = Nothing
                        ByteCount = 0
                        objRS232.CommErrorFlag = False
                        objRS232.ClearInputBuffer()
                    ElseIf Not objRS232.CommRcvFlag Then
                        ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "AFS mid cmd Unk Event")
                        'Unknown Event, nothing we can do but clear the buffer.
                        mabRcvBuff = Nothing
                        ByteCount = 0
                        objRS232.CommErrorFlag = False
                        objRS232.CommTimeoutFlag = False
                        objRS232.ClearInputBuffer()
                    Else
                        'We should have the second part of the message now
                        objRS232.CommRcvFlag = False
                        mabTmpBuff = objRS232.ReceiveData
                        If UBound(mabTmpBuff) >= 79 Then 'actual cmd length is 80, but maybe the 81st is a space
                            For j As Integer = 2 To 81
                                mabRcvBuff(j) = mabTmpBuff(j - 2)
                            Next
                            ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "AFS Process Command")
                            mabTmpBuff = moPortObj.ProcessAFSMsg(mabRcvBuff)
                            'Write the response (should be null)
                            If Not mabTmpBuff Is Nothing Then
                                objRS232.TransmitData = mabTmpBuff
                                objRS232.Timeout = 100
                                ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "AFS Write Ack")
                                objRS232.Write()
                                objRS232.CommTxDoneFlag = False
                                objRS232.CommTimeoutFlag = False
                            End If
                        End If
                    End If
                Else
                    'Bogus Message received, ignore and clear buffer
                    ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "AFS Bad Message - " & ByteArryToString(mabTmpBuff))
                    objRS232.ClearInputBuffer()
                End If
            Catch ex As Exception
                ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.ToString & " " & ex.StackTrace)
                objRS232.CommErrorFlag = False
                objRS232.CommTimeoutFlag = False
                objRS232.Close()
                objRS232.Open()
            End Try

        Loop Until Me.StopThrd
        ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.INFO, clsQUAVOVEXEventLogger.LogTargets.FILE, "Ending AFS Thread")
    End Sub

    Private Sub ModbusThread()

        ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.INFO, clsQUAVOVEXEventLogger.LogTargets.FILE, "Starting Modbus Thread")

        objRS232.Timeout = 3000
        objRS232.ClearInputBuffer()
        Dim readmsg As String
        Do
            Try
                objRS232.CommTimeoutFlag = False
                objRS232.CommErrorFlag = False
                objRS232.Bytes2Read = 2
                objRS232.Read()
                If objRS232.CommTimeoutFlag Then
                    ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "Timeout waiting for Modbus Command.")
                    'Time Out waiting for Header Message
                    If Me.StopThrd Then
                        Exit Do
                    End If
                    objRS232.ClearInputBuffer()
                    Continue Do
                ElseIf objRS232.CommErrorFlag Then
                    ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "Comm Error waiting for Modbus Command.")
                    'Some kind of comm error, flush the buffer and ignore
                    objRS232.ClearInputBuffer()
                    Continue Do
                ElseIf Not objRS232.CommRcvFlag Then
                    ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "Unknown Event Error waiting for Modbus Command.")
                    'Unknown Event, nothing we can do but clear the buffer.
                    objRS232.ClearInputBuffer()
                    Continue Do
                End If


                mabTmpBuff = objRS232.ReceiveData
                If UBound(mabTmpBuff) <> 1 Then
                    mabTmpBuff = Nothing
                    mabRcvBuff = Nothing
                    ByteCount = 0
                    objRS232.ClearInputBuffer()
                    Continue Do
                End If

                If mabTmpBuff Is Nothing Then Continue Do
                'we got something, see if its the UNlock all command
                readmsg = ""
                For j As Integer = 0 To UBound(mabTmpBuff)
                    readmsg = readmsg & Chr(mabTmpBuff(j))
                Next
                If UCase(readmsg) = "UN" Then
                    moPortObj.UnLockAllControllers()
                End If

                objRS232.CommRcvFlag = False
                objRS232.CommTimeoutFlag = False
                objRS232.Bytes2Read = 6
                objRS232.Read()
                Dim tmparry() As Byte
                tmparry = objRS232.ReceiveData
                If tmparry Is Nothing Then Continue Do
                If UBound(tmparry) <> 5 Then
                    ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "Modbus Command has wrong number of bytes.")
                    'we got here and have less or more than two bytes in the receive buffer 
                    'so we are out of sync with the port
                    mabTmpBuff = Nothing
                    mabRcvBuff = Nothing
                    ByteCount = 0
                    objRS232.ClearInputBuffer()
                Else
                    ReDim Preserve mabTmpBuff(7)
                    mabTmpBuff(2) = tmparry(0)
                    mabTmpBuff(3) = tmparry(1)
                    mabTmpBuff(4) = tmparry(2)
                    mabTmpBuff(5) = tmparry(3)
                    mabTmpBuff(6) = tmparry(4)
                    mabTmpBuff(7) = tmparry(5)
                    If mabTmpBuff(1) = 3 Then
                        CommActive = True
                        mabTmpBuff = moPortObj.ProcessModMsg(mabTmpBuff)
                        If Not mabTmpBuff Is Nothing Then
                            'Write the response 
                            objRS232.TransmitData = mabTmpBuff
                            objRS232.Write()
                            objRS232.CommTxDoneFlag = False
                            objRS232.CommTimeoutFlag = False
                        End If
                    ElseIf mabTmpBuff(1) = 6 Then
                        mabTmpBuff = moPortObj.ProcessModMsg(mabTmpBuff)
                        If Not mabTmpBuff Is Nothing Then
                            'Write the response 
                            objRS232.TransmitData = mabTmpBuff
                            objRS232.Write()
                            objRS232.CommTxDoneFlag = False
                            objRS232.CommTimeoutFlag = False
                        End If
                    ElseIf mabTmpBuff(1) = 16 Then
                        ByteCount = mabTmpBuff(6) + 1
                        mabRcvBuff = New Byte(ByteCount + 7) {}

                        For j As Integer = 0 To 7
                            mabRcvBuff(j) = mabTmpBuff(j)
                        Next
                        'Command Messages - Send the data portion of the msg
                        objRS232.Bytes2Read = ByteCount
                        objRS232.Read()

                        If objRS232.CommTimeoutFlag Then
                            ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "Modbus Command - timeout in mid message.")
                            'Time Out waiting for Second part
                            mabRcvBuff = Nothing
                            ByteCount = 0
                            objRS232.CommTimeoutFlag = False
                        ElseIf objRS232.CommErrorFlag Then
                            ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "Modbus Command mid Message Comm Error.")
                            'Some kind of comm error, flush the buffer and ignore
                            mabRcvBuff = Nothing
                            ByteCount = 0
                            objRS232.CommErrorFlag = False
                            objRS232.ClearInputBuffer()
                        ElseIf Not objRS232.CommRcvFlag Then
                            ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "Modbus Command mid message Unknown Event Error.")
                            'Unknown Event, nothing we can do but clear the buffer.
                            mabRcvBuff = Nothing
                            ByteCount = 0
                            objRS232.CommErrorFlag = False
                            objRS232.CommTimeoutFlag = False
                            objRS232.ClearInputBuffer()
                        Else
                            'We should have the second part of the message now
                            objRS232.CommRcvFlag = False
                            mabTmpBuff = objRS232.ReceiveData
                            For j As Integer = 8 To ByteCount + 7
                                mabRcvBuff(j) = mabTmpBuff(j - 8)
                            Next

                            mabTmpBuff = moPortObj.ProcessModMsg(mabRcvBuff)
                            'Write the response 
                            If Not mabTmpBuff Is Nothing Then
                                objRS232.TransmitData = mabTmpBuff
                                objRS232.Write()
                                objRS232.CommTxDoneFlag = False
                                objRS232.CommTimeoutFlag = False
                            End If
                        End If
                    Else
                        objRS232.ClearInputBuffer()
                    End If
                End If
            Catch ex As Exception
                ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.ToString & " " & ex.StackTrace)
                objRS232.CommErrorFlag = False
                objRS232.CommTimeoutFlag = False
                objRS232.Close()
                objRS232.Open()
            End Try
        Loop Until Me.StopThrd
        ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.INFO, clsQUAVOVEXEventLogger.LogTargets.FILE, "Ending Modbus Thread")
    End Sub

#End Region

    ''' <summary>
    ''' Turns each byte into one character with Chr, so a 2-byte array gives a 2-character string.
    ''' An empty array has UBound -1 and gives "", while Nothing makes UBound throw.
    ''' </summary>
    Public Function ByteArryToString(ByVal bArry() As Byte) As String
        Dim sTmp As String = ""
        For iCnt As Integer = 0 To UBound(bArry)
            sTmp &= Chr(bArry(iCnt))
        Next
        Return sTmp
    End Function

    ''' <summary>
    ''' The standard dispose pattern: all the cleanup is in the overload below, and SuppressFinalize
    ''' follows because that overload has already released the port.
    ''' </summary>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Runs the same stop, join and close sequence as the setters, with 5 s waits instead of 10 s,
    ''' then drops the RS-232 and port references so that the object cannot be reopened.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        Try
            ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "Disposing AFS Comm Obj")
            If disposing Then
                ' free other state (managed objects).
            End If

            ' Set before the Joins so that the worker leaves its loop at the next check. A worker
            ' that is sleeping or reading finishes that step first.
            StopThrd = True

            If Me.AFSThrd IsNot Nothing Then
                AFSThrd.Join(5000)
            End If
            AFSThrd = Nothing
            If Me.ModbusThrd IsNot Nothing Then
                ModbusThrd.Join(5000)
            End If
            ModbusThrd = Nothing
            ' Close comes after the Joins, so a worker that stopped in time never touches a closed
            ' port. Setting the field to Nothing makes later SoftRTS sets skip the RS-232 object.
            If Me.objRS232 IsNot Nothing Then
                Me.objRS232.Close()
                Me.objRS232 = Nothing
            End If
            Me.moPortObj = Nothing

        Catch ex As Exception
            ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.ToString & " " & ex.StackTrace)
        End Try
    End Sub

#Region "ThreadFunc"

    ''' <summary>
    ''' AFS worker. It polls the receive buffer, appends whatever arrived to a local buffer, and
    ''' when a byte of 13 shows up it hands the whole buffer to ProcessAFSMsg and transmits the
    ''' reply. The local buffer persists across passes, so one request may arrive over several
    ''' polls.
    ''' </summary>
    Private Sub AFsThread2()
        ' Indexes 0 to 128, but the overrun check stops filling at count 128, so index 128 is
        ' never written and always holds 0.
        Dim rcvbytstr() As Byte = New Byte(128) {}
        Dim x As Integer
        Dim rcvbytecnt As Integer
        Dim lc As Integer

        ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.INFO, clsQUAVOVEXEventLogger.LogTargets.FILE, "Starting AFS Thread2")
        objRS232.ClearInputBuffer()
        ' The buffer must start all zero because ProcessAFSMsg receives the whole array, and stale
        ' bytes past the current request would otherwise reach it.
        For x = 0 To 127
            rcvbytstr(x) = 0
        Next
        rcvbytecnt = 0
        ' StopThrd is checked only here, so a stop request takes effect after the current read,
        ' any write and the sleep at the end of the pass.
        Do While Not Me.StopThrd
            Try
                ' Asks for up to 100 bytes per poll. ReceiveData is Nothing when nothing arrived,
                ' and the rest of the pass is then skipped apart from the sleep.
                objRS232.Bytes2Read = 100
                objRS232.ReadUARTBuffer()
                Dim trytbytearry As Byte()
                trytbytearry = objRS232.ReceiveData
                If Not trytbytearry Is Nothing Then
                    ' Appends each new byte at rcvbytecnt. For example, 5 bytes already held plus
                    ' 3 new ones fill indexes 5 to 7 and leave the count at 8.
                    For x = 0 To UBound(trytbytearry)
                        rcvbytstr(rcvbytecnt) = trytbytearry(x)
                        rcvbytecnt = rcvbytecnt + 1
                        ' Throws once 128 bytes are held without a terminator. For example, 125
                        ' held plus 4 arriving throws on the third new byte, and the handler then
                        ' clears the buffer.
                        If rcvbytecnt > 127 Then
                            Throw New ApplicationException("Buffer Overrun")
                        End If
                    Next
                    ' The unlock-all header is recognised only at the very start of the buffer,
                    ' with two accepted values for each byte. It is not passed to ProcessAFSMsg,
                    ' and the buffer is reset so the next bytes begin a fresh request.
                    If (rcvbytstr(0) = 85 Or rcvbytstr(0) = 117) And (rcvbytstr(1) = 78 Or rcvbytstr(1) = 110) Then
                        'check if this is the UNlock all controllers command
                        moPortObj.UnLockAllControllers()
                        For x = 0 To 127
                            rcvbytstr(x) = 0
                        Next x
                        rcvbytecnt = 0
                    Else

                        ' Scans every byte held, not just the new ones, so a terminator anywhere
                        ' in the accumulated buffer completes the request.
                        For lc = 0 To rcvbytecnt - 1
                            ' A byte of 13 marks the end of an AFS request. No length check is
                            ' made, so a lone 13 still produces a call to ProcessAFSMsg.
                            If rcvbytstr(lc) = 13 Then
                                CommActive = True
                                ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "AFS Process Message")
                                ' Receives the full 129-byte array, zero-padded after the request,
                                ' and not the count. A Nothing result means no reply is sent.
                                mabTmpBuff = moPortObj.ProcessAFSMsg(rcvbytstr)
                                If Not mabTmpBuff Is Nothing Then
                                    'make string here for debugging
                                    Dim sTrytxstr As String = "AFSID:" & CStr(mabTmpBuff(0) - 128)
                                    For x = 1 To UBound(mabTmpBuff)
                                        sTrytxstr = sTrytxstr & Chr(mabTmpBuff(x))
                                    Next
                                    ' RTS and DTR are raised only while a reply is being sent, and
                                    ' are dropped after a short pause below.
                                    objRS232.Rts = True
                                    objRS232.Dtr = True

                                    'Write the response 
                                    objRS232.TransmitData = mabTmpBuff
                                    objRS232.Timeout = 300
                                    ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "AFS Send Message")
                                    objRS232.Write()
                                    objRS232.CommTxDoneFlag = False
                                    objRS232.CommTimeoutFlag = False
                                    ' Keeps RTS and DTR up for 10 ms after Write returns before
                                    ' releasing them.
                                    Thread.Sleep(10)
                                    objRS232.Rts = False
                                    objRS232.Dtr = False
                                End If
                                ' The buffer is cleared whether or not a reply was produced, and
                                ' any bytes that arrived after the terminator in the same poll are
                                ' discarded with it. Exit For ends the scan because the buffer is
                                ' now empty.
                                rcvbytecnt = 0
                                For x = 0 To 127
                                    rcvbytstr(x) = 0
                                Next x
                                rcvbytecnt = 0
                                Exit For
                            End If
                        Next lc
                    End If
                End If
                GC.Collect()
                ' The pause between polls shrinks as priority rises: 50, 75 or 100 ms. A request
                ' therefore arrives over several passes and is answered within roughly one pause
                ' after its terminator is received.
                If Me.mThreadPriority = "Highest" Then
                    Thread.Sleep(50)
                ElseIf Me.mThreadPriority = "Above Normal" Then
                    Thread.Sleep(75)
                Else
                    Thread.Sleep(100)
                End If
            Catch ex As Exception
                ' Unlike the other handlers, this one logs at DEBUG level. Any failure, including
                ' the overrun, drops the partial request.
                ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "AFSThread2 Error - " & ex.ToString())
                For x = 0 To 127
                    rcvbytstr(x) = 0
                Next x
                rcvbytecnt = 0
                objRS232.CommErrorFlag = False
                objRS232.CommTimeoutFlag = False
                ' Reopening the port resets the link after an error. The 1 s sleep that follows
                ' keeps a port that fails repeatedly from spinning the loop.
                objRS232.Close()
                GC.Collect()
                objRS232.Open()
                Thread.Sleep(1000)
            End Try

        Loop

    End Sub

    ''' <summary>
    ''' Modbus worker. It has no terminator byte: bytes gather across polls, and a poll that returns
    ''' no data ends the request, which is then passed to ProcessModMsg. The reply is written back
    ''' between RTS/DTR changes.
    ''' </summary>
    Private Sub ModbusThread2()
        ' Indexes 0 to 140. Filling stops at count 140, so index 140 always stays 0, and the other
        ' 140 bytes are cleared after each request.
        Dim rcvbytstr() As Byte = New Byte(140) {}
        Dim x, rcvbytecnt As Integer

        objRS232.Timeout = 3000
        objRS232.ClearInputBuffer()
        For x = 0 To 139
            rcvbytstr(x) = 0
        Next
        rcvbytecnt = 0
        ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.INFO, clsQUAVOVEXEventLogger.LogTargets.FILE, "Starting Modbus Thread2")
        Do While Not Me.StopThrd
            ' A heartbeat counter on the controller object that rises by one on every pass. It
            ' runs 0 to 30001: at 30000 it steps to 30001, and the next pass sees more than 30000
            ' and resets it to 0.
            If moPortObj.ObjCtrlr IsNot Nothing Then
                If moPortObj.ObjCtrlr.ModThreadCount > 30000 Then
                    moPortObj.ObjCtrlr.ModThreadCount = 0
                Else
                    moPortObj.ObjCtrlr.ModThreadCount += 1
                End If
            End If
            Try
                ' Asks for up to 140 bytes, the same as the buffer's usable size. A single full
                ' read is still allowed, but it trips the overrun check on its last byte.
                objRS232.Bytes2Read = 140
                objRS232.ReadUARTBuffer()
                Dim trytbytearry As Byte()
                trytbytearry = objRS232.ReceiveData
                If Not trytbytearry Is Nothing Then
                    ' Adds to any bytes kept from earlier polls. The count crossing 139 throws,
                    ' for example 138 held plus 3 new bytes throws on the second new byte.
                    For x = 0 To UBound(trytbytearry)
                        rcvbytstr(rcvbytecnt) = trytbytearry(x)
                        rcvbytecnt = rcvbytecnt + 1
                        If rcvbytecnt > 139 Then
                            Throw New ApplicationException("Buffer Overrun")
                        End If
                    Next
                    ' An unlock-all header at the start of the buffer is acted on and discarded
                    ' here. It never reaches ProcessModMsg because the buffer has already been
                    ' reset.
                    If (rcvbytstr(0) = 85 Or rcvbytstr(0) = 117) And (rcvbytstr(1) = 78 Or rcvbytstr(1) = 110) Then
                        'check if this is the UNlock all controllers command
                        moPortObj.UnLockAllControllers()
                        For x = 0 To 139
                            rcvbytstr(x) = 0
                        Next x
                        rcvbytecnt = 0
                    End If
                    ' Checked in both branches so that a set trigger throws whether or not data
                    ' arrived on this pass.
                    If ErrTrig Then
                        Throw New ApplicationException("Triggered Error")
                    End If
                    ' A short pause after receiving data (20, 35 or 50 ms) lets the rest of a
                    ' request arrive before the next poll. A poll that then finds nothing ends the
                    ' request.
                    If Me.mThreadPriority = "Highest" Then
                        Thread.Sleep(20)
                    ElseIf Me.mThreadPriority = "Above Normal" Then
                        Thread.Sleep(35)
                    Else
                        Thread.Sleep(50)
                    End If
                Else
                    ' Reached when a poll returns nothing. If bytes are held, the silence marks
                    ' the request as complete; if none are held, the pass only sleeps.
                    If rcvbytecnt > 0 Then
                        CommActive = True
                        ' Passes the whole zero-padded 141-byte array without the count, so
                        ' ProcessModMsg must find the request length from its contents.
                        mabTmpBuff = moPortObj.ProcessModMsg(rcvbytstr)
                        If Not mabTmpBuff Is Nothing Then
                            ' The control lines are raised only for a reply. If ProcessModMsg
                            ' returns Nothing, the lines stay low and the request is dropped
                            ' without an answer.
                            objRS232.Rts = True
                            objRS232.Dtr = True
                            'Write the response 
                            objRS232.TransmitData = mabTmpBuff
                            objRS232.Write()
                            objRS232.CommTxDoneFlag = False
                            objRS232.CommTimeoutFlag = False
                            ' A 50 ms pause after Write returns before RTS and DTR are released,
                            ' longer than the 10 ms the AFS worker uses.
                            Thread.Sleep(50)
                            objRS232.Rts = False
                            objRS232.Dtr = False
                        End If
                        ' Cleared after every request, replied to or not, so the next bytes start
                        ' at index 0.
                        For x = 0 To 139
                            rcvbytstr(x) = 0
                        Next x
                        rcvbytecnt = 0
                    End If
                    If ErrTrig Then
                        Throw New ApplicationException("Triggered Error")
                    End If
                    ' The idle pause (50, 75 or 100 ms) is longer than the pause after receiving
                    ' data, so the port is polled more slowly while the line is quiet.
                    If Me.mThreadPriority = "Highest" Then
                        Thread.Sleep(50)
                    ElseIf Me.mThreadPriority = "Above Normal" Then
                        Thread.Sleep(75)
                    Else
                        Thread.Sleep(100)
                    End If
                End If
                GC.Collect()
            Catch ex As Exception
                ' Overruns, forced errors and port failures all come here and are logged at ERR
                ' level.
                ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.ToString & " " & ex.StackTrace)
                ' While stopping, the port is left as it is, so that Dispose or a setter can close
                ' it without this thread reopening it after the Join.
                If Not StopThrd Then
                    objRS232.CommErrorFlag = False
                    objRS232.CommTimeoutFlag = False
                    objRS232.Close()
                    GC.Collect()
                    objRS232.Open()
                End If
                ' With the trigger set, there is no pause and no buffer reset, so any bytes held
                ' survive and the next pass throws again at once, closing and reopening the port
                ' on each pass until the flag is cleared.
                If Not ErrTrig Then
                    Thread.Sleep(500)
                    For x = 0 To 139
                        rcvbytstr(x) = 0
                    Next x
                    rcvbytecnt = 0
                End If
            End Try
        Loop
        ActivityLog.Logger?.LogEvent(clsQUAVOVEXEventLogger.LogType.INFO, clsQUAVOVEXEventLogger.LogTargets.FILE, "Ending Modbus Thread2")
    End Sub


#End Region


End Class
