Imports System.Net
Imports System.Net.Sockets
Imports System.Runtime.CompilerServices
Imports System.Threading
Imports System.Threading.Tasks
Imports B310CTRL

''' <summary>
''' The controller library as the operator program uses it: a clsB310ControlBus on COM1 with two
''' BF415 units of the B310 stand-in, their loops, the SCADA port (Modbus over TCP and serial) and
''' loops fed by serial probes. Serial lines other than the bus are socat pty pairs linked as COMn
''' in the working folder. Run with stubs/env.sh sourced.
''' </summary>
<Collection("B310 stand-in")>
Public Class ControlBusTests
    Implements IClassFixture(Of ControlBusTests.Bus)

    Public Class Bus
        Implements IDisposable
        Public ReadOnly Bench As New B310Bench(2, 1)
        Public ReadOnly ControlBus As clsB310ControlBus
        Public ReadOnly Procs As New List(Of Process)

        Public Sub New()
            Dim cwd As String = Environment.CurrentDirectory
            ' The library is constructed with the bench folder as working directory, and the old
            ' directory is restored at once, so COMn links made later by PtyPair through
            ' Path.GetFullPath land in the restored directory.
            Environment.CurrentDirectory = Bench.Folder
            ControlBus = New clsB310ControlBus(1, 38400)
            Environment.CurrentDirectory = cwd
            ' Units that never answered keep UnitType -1, so this waits until unit 1 has answered,
            ' up to 20.
            B310Bench.WaitFor(Function() ControlBus.Controllers(1).UnitType <> -1, 20)
        End Sub

        ''' <summary>
        ''' A pty pair: COM[Port] in the working folder for the library, the returned path for the
        ''' other side.
        ''' </summary>
        Public Function PtyPair(ByVal Port As Integer) As String
            Dim com As String = Path.GetFullPath("COM" & Port)
            Dim other As String = com & "-far"
            ' Removing a link left by an earlier run keeps the wait below from succeeding before
            ' socat has made the new pair.
            File.Delete(com)
            ' Both ends are raw with echo off, so bytes pass unchanged and nothing written comes
            ' back to the writer.
            Procs.Add(Process.Start("socat", "pty,raw,echo=0,link=" & com & " pty,raw,echo=0,link=" & other))
            B310Bench.WaitFor(Function() File.Exists(com) And File.Exists(other), 10)
            Return other
        End Function

        Public Sub StartProbe(ByVal Device As String, ByVal Args As String, <CallerFilePath> Optional ByVal Here As String = "")
            ' B310Sim.exe is searched for under stubs/B310Sim, relative to this source file's
            ' compile-time path; the first match is used, and indexing throws when none has been
            ' built.
            Dim sim As String = Directory.GetFiles(Path.GetFullPath(Path.Combine(Path.GetDirectoryName(Here), "..", "..", "stubs", "B310Sim")), "B310Sim.exe", SearchOption.AllDirectories)(0)
            Procs.Add(Process.Start("mono", """" & sim & """ probe " & Device & " " & Args))
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' The bus is closed before the socat and probe processes behind its ports are killed,
            ' and the bench is disposed last.
            ControlBus.Dispose()
            For Each p As Process In Procs
                If Not p.HasExited Then p.Kill()
            Next
            Bench.Dispose()
        End Sub
    End Class

    Private ReadOnly Fx As Bus
    Private ReadOnly Ctrl As clsB310Controller

    Public Sub New(ByVal Fixture As Bus)
        Fx = Fixture
        ' Unit 0 serves the SCADA and serial-probe tests; unit 1 serves the plain loop tests.
        Ctrl = Fixture.ControlBus.Controllers(0)
    End Sub

    <Fact>
    Public Sub Bus_FindsTheUnitsThatAnswerAndTheirType()
        Assert.Equal(1, Fx.ControlBus.Controllers(0).UnitType)
        Assert.Equal(1, Fx.ControlBus.Controllers(1).UnitType)
        ' Units 2 and 3 get no reply on the line and keep -1.
        Assert.Equal(-1, Fx.ControlBus.Controllers(2).UnitType)
        Assert.Equal(-1, Fx.ControlBus.Controllers(3).UnitType)
        Assert.True(Fx.ControlBus.Controllers(1).Active)
        Assert.Equal("Active", Fx.ControlBus.Status)
    End Sub

    <Fact>
    Public Sub Loop_SetPointAndModeReachTheUnitAndComeBack()
        Dim lp As clsB310Loop = Fx.ControlBus.Controllers(1).Loops(3)
        lp.ControlMode = clsB310Loop.ContMode.CM_AUTO
        lp.SetPoint = 60
        ' The unit controls toward the new setpoint only if it got both.
        Assert.True(B310Bench.WaitFor(Function() Math.Abs(lp.CurrValue - 60) < 1, 15), "CurrValue " & lp.CurrValue)
        Assert.Equal(60.0F, lp.SetPoint)
        Assert.Equal(clsB310Loop.ContMode.CM_AUTO, lp.ControlMode)
    End Sub

    <Fact>
    Public Sub Loop_ManualOutputIsKeptByTheUnit()
        Dim lp As clsB310Loop = Fx.ControlBus.Controllers(1).Loops(4)
        lp.ControlMode = clsB310Loop.ContMode.CM_MANUAL
        lp.OutPercent = 80
        Thread.Sleep(1500)
        Assert.Equal(80.0F, lp.OutPercent)
        Assert.Equal(clsB310Loop.ContMode.CM_MANUAL, lp.ControlMode)
    End Sub

    <Fact>
    Public Sub ScadaModbusTcp_ReadsALoopAndWritesItsSetPoint()
        Dim lp As clsB310Loop = Ctrl.Loops(5)
        ' Binding port 0 gets a free port number from the system; the listener is stopped so the
        ' SCADA port can bind it.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Ctrl.ModbusAddress = 1
        Ctrl.SCADAPortObj.SCADAMode = "Modbus"
        Ctrl.SCADAPortObj.SCADATCPPort = port
        Ctrl.SCADAPortObj.SCADAConnection = "Socket"
        Using client As New TcpClient("127.0.0.1", port)
            Dim s As NetworkStream = client.GetStream()
            s.ReadTimeout = 5000
            ' Read registers 74/75: loop 5's setpoint, high word first.
            s.Write(New Byte() {0, 7, 0, 0, 0, 6, 1, 3, 0, 74, 0, 2}, 0, 12)
            Dim reply(12) As Byte
            ReadAll(s, reply)
            ' Length 7 counts the unit, function and byte-count bytes plus 4 data bytes, making 13
            ' bytes in all.
            Assert.Equal(New Byte() {0, 7, 0, 0, 0, 7, 1, 3, 4}, reply.Take(9).ToArray())
            ' The wire carries the high word and high byte first, so the data bytes are reversed
            ' for the little-endian BitConverter.
            Assert.Equal(lp.SetPoint, BitConverter.ToSingle(New Byte() {reply(12), reply(11), reply(10), reply(9)}, 0))
            Dim sp() As Byte = BitConverter.GetBytes(42.5F)
            ' Function 16 has length 11 (unit 1, function 1, address 2, count 2, byte count 1,
            ' data 4); sp(3) goes first because GetBytes is little-endian.
            s.Write(New Byte() {0, 8, 0, 0, 0, 11, 1, 16, 0, 74, 0, 2, 4, sp(3), sp(2), sp(1), sp(0)}, 0, 17)
            Dim ack(11) As Byte
            ReadAll(s, ack)
            ' The acknowledgement echoes the start address and count, with length 6.
            Assert.Equal(New Byte() {0, 8, 0, 0, 0, 6, 1, 16, 0, 74, 0, 2}, ack)
        End Using
        Assert.Equal(42.5F, lp.SetPoint)
        ' Still there after polls of the unit, so the unit holds it too.
        Thread.Sleep(1500)
        ' The unit is polled during the wait, so a value it did not hold would have been read back
        ' over the setpoint.
        Assert.Equal(42.5F, lp.SetPoint)
    End Sub

    <Fact>
    Public Sub ScadaModbusSerial_IgnoresAFrameWithABadCrc()
        Dim far As String = Fx.PtyPair(12)
        Ctrl.ModbusAddress = 1
        Ctrl.SCADAPortObj.SCADAMode = "Modbus"
        Ctrl.SCADAPortObj.SCADACommPort = 12
        Ctrl.SCADAPortObj.SCADAConnection = "Serial"
        Using fs As New FileStream(far, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite, 1)
            ' The RTU frame addresses unit 1 with function 3, register 74 and count 2; its last
            ' two bytes are the CRC, low byte first.
            Dim good() As Byte = {1, 3, 0, 74, 0, 2, &HE5, &HDD}
            Dim bad() As Byte = CType(good.Clone(), Byte())
            ' Flipping every bit of the CRC's last byte leaves the frame length unchanged while
            ' making the check fail.
            bad(7) = bad(7) Xor &HFF
            ' The reply is 9 bytes: address, function, byte count, 4 data bytes and a 2-byte CRC.
            Dim buf(8) As Byte
            Thread.Sleep(500)
            ' One read is started before either frame is sent, so the read that must stay pending
            ' after the bad frame is the same one that completes on the good frame.
            Dim reading As Task(Of Integer) = fs.ReadAsync(buf, 0, 9)
            fs.Write(bad, 0, bad.Length)
            fs.Flush()
            Assert.False(reading.Wait(1500), "a reply came to a corrupted frame")
            fs.Write(good, 0, good.Length)
            fs.Flush()
            Assert.True(reading.Wait(3000), "no reply to a good frame")
            Assert.Equal(New Byte() {1, 3, 4}, buf.Take(3).ToArray())
        End Using
        ' The connection goes back to Socket, the setting the TCP test uses.
        Ctrl.SCADAPortObj.SCADAConnection = "Socket"
    End Sub

    <Fact>
    Public Sub SerialProbeLoops_ParseAsciiAndModbusReplies()
        Dim asciiLoop As clsB310Loop = Ctrl.Loops(10)
        Dim modbusLoop As clsB310Loop = Ctrl.Loops(11)
        Fx.StartProbe(Fx.PtyPair(25), "ascii value=7.25")
        Fx.StartProbe(Fx.PtyPair(26), "modbus value=3.5")
        Try
            SerialInput(asciiLoop, 25, DataFile("ProbeAscii.dcf"))
            SerialInput(modbusLoop, 26, DataFile("ProbeModbus.dcf"))
            Assert.True(B310Bench.WaitFor(Function() Math.Abs(asciiLoop.CurrValue - 7.25) < 0.1, 20), "ASCII " & asciiLoop.CurrValue)
            Assert.True(B310Bench.WaitFor(Function() Math.Abs(modbusLoop.CurrValue - 3.5) < 0.1, 20), "Modbus " & modbusLoop.CurrValue)
            ' SerialDriverStatus True is the fault flag, as the next test shows.
            Assert.False(asciiLoop.SerialDriverStatus Or modbusLoop.SerialDriverStatus)
        Finally
            ' Clearing the config file in Finally ends the loop's serial input even when an
            ' assertion fails.
            asciiLoop.SerialConfigFile = ""
            modbusLoop.SerialConfigFile = ""
        End Try
    End Sub

    <Fact>
    Public Sub SerialProbeLoop_ModbusProbeThatAnswersLate_ClearsItsFault()
        Dim lp As clsB310Loop = Ctrl.Loops(12)
        Dim far As String = Fx.PtyPair(27)
        Try
            SerialInput(lp, 27, DataFile("ProbeModbus.dcf"))
            ' Nothing answers yet: the polls time out and the loop reports its driver fault.
            Assert.True(B310Bench.WaitFor(Function() lp.SerialDriverStatus, 20), "no fault without a probe")
            Fx.StartProbe(far, "modbus value=4.5")
            Assert.True(B310Bench.WaitFor(Function() Math.Abs(lp.CurrValue - 4.5) < 0.1, 20), "Modbus " & lp.CurrValue)
            Assert.False(lp.SerialDriverStatus)
        Finally
            lp.SerialConfigFile = ""
        End Try
    End Sub

    <Fact>
    Public Sub SerialProbeLoop_PortHeldByAnotherClient_ReportsNoFreshReading()
        Dim lp As clsB310Loop = Ctrl.Loops(13)
        Fx.StartProbe(Fx.PtyPair(28), "ascii value=6.5")
        Dim taken As New ManualResetEventSlim()
        Dim done As New ManualResetEventSlim()
        ' The port's comm mutex belongs to the thread that took it, so one thread takes and releases it.
        Dim holder As New Thread(Sub()
                                     ' This takes the same mutex the loop's driver needs for port
                                     ' 28.
                                     If Fx.ControlBus.SerialDevMgr.WaitForCommMutex("28") Then
                                         taken.Set()
                                         done.Wait()
                                         Fx.ControlBus.SerialDevMgr.ReleaseCommMutex("28")
                                     End If
                                 End Sub)
        Try
            SerialInput(lp, 28, DataFile("ProbeAscii.dcf"))
            Assert.True(B310Bench.WaitFor(Function() Math.Abs(lp.CurrValue - 6.5) < 0.1, 20), "ASCII " & lp.CurrValue)
            ' While another client holds the port, no request goes out: after three cycles without a reading the loop reports its driver fault.
            holder.Start()
            Assert.True(taken.Wait(15000), "the port's comm mutex was not free")
            ' The wait is longer than the others because the fault comes only after three cycles
            ' without a reading.
            Assert.True(B310Bench.WaitFor(Function() lp.SerialDriverStatus, 45), "an old reply taken as fresh")
        Finally
            ' Setting done in Finally lets the holder release the mutex even when an assertion
            ' fails.
            done.Set()
            lp.SerialConfigFile = ""
        End Try
    End Sub

    <Fact>
    Public Sub SerialProbeLoop_CharSpaceZeroBeforeAnotherCommLine_SendsTheRequestWhole()
        Dim lp As clsB310Loop = Ctrl.Loops(14)
        Dim far As String = Fx.PtyPair(29)
        Dim dcf As String = Path.Combine(Fx.Bench.Folder, "CharSpace0.dcf")
        Dim shipped As String = File.ReadAllText(DataFile("ProbeAscii.dcf"))
        ' The new file keeps the shipped file from its [Driver] section on and replaces its comm
        ' parameters. Substring throws if the shipped file has no [Driver] section.
        File.WriteAllText(dcf, "[Comm Parameters]" & vbLf & "CharSpace=0" & vbLf & "CommSettings=9600,8,1,N" & vbLf & shipped.Substring(shipped.IndexOf("[Driver]")))
        Using fs As New FileStream(far, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite, 1)
            Try
                SerialInput(lp, 29, dcf)
                ' Without spacing the request "PV?" CR is written at once; 20 ms spacing sends it a byte at a time.
                Dim buf(15) As Byte
                Dim reading As Task(Of Integer) = fs.ReadAsync(buf, 0, buf.Length)
                Assert.True(reading.Wait(10000), "no request")
                ' One read of up to 16 bytes returning 4 ("PV?" plus CR) shows the request arrived
                ' in one piece.
                Assert.Equal(4, reading.Result)
            Finally
                lp.SerialConfigFile = ""
            End Try
        End Using
    End Sub

    Private Shared Sub ReadAll(ByVal s As Stream, ByVal buf() As Byte)
        Dim got As Integer = 0
        ' The loop stops early only when the stream ends and leaves the rest of buf zero;
        ' ReadTimeout makes a silent peer throw instead.
        While got < buf.Length
            Dim n As Integer = s.Read(buf, got, buf.Length - got)
            If n <= 0 Then Exit While
            got += n
        End While
    End Sub

    ''' <summary>Makes the loop a serial input as the add-loop dialog stores one: the port in PWMPeriod, the parameter index in InputModule.</summary>
    Private Shared Sub SerialInput(ByVal Lp As clsB310Loop, ByVal Port As Integer, ByVal Dcf As String)
        ' The port and input type are set before the config file, as the add-loop dialog stores
        ' them.
        Lp.PWMPeriod = Port
        Lp.AssignInputDev(0, -1, clsB310Loop.InType.SER)
        Lp.SerialConfigFile = Dcf
    End Sub

    Private Shared Function DataFile(ByVal Name As String, <CallerFilePath> Optional ByVal Here As String = "") As String
        ' CallerFilePath gives this source file's compile-time path, and the .dcf files sit beside
        ' it.
        Return Path.Combine(Path.GetDirectoryName(Here), Name)
    End Function

End Class
