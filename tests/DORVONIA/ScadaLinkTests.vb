Imports System.Net.Sockets
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Threading
Imports System.Threading.Tasks
Imports B310CTRL
Imports DORVONIA.RalmeVo

''' <summary>
''' The SCADA links as the program sets them up: FillMainIni reads the SCADA mode, comm port and TCP port
''' from D:\Active\DORVONIA.CFG, FillUnitIni the unit's AFS and Modbus addresses from CONTROL0.CFG, and
''' SetBioCmd hands them to the controller's SCADA port, as frmMain's start (SendUnitIniToDLL) and the setup
''' screen do. The unit is unit 0 of a clsB310ControlBus on the B310 stand-in; this test is the SCADA master,
''' on the far end of COM2 (a pty pair in the bus folder) or on 127.0.0.1. The library holds one SCADA port for
''' the whole process, so these tests run in a test process of their own (tests/run.sh).
''' </summary>
<Collection("B310 stand-in")>
Public Class ScadaLinkTests
    Implements IClassFixture(Of ScadaLinkTests.Program)

    Private Shared ReadOnly Exe As Assembly = GetType(frmMain).Assembly
    Private Shared ReadOnly Globals As Type = Exe.GetType("DORVONIA.RalmeVo.Globals")
    Private Shared ReadOnly Module1 As Type = Exe.GetType("DORVONIA.RalmeVo.Module1")

    Public Class Program
        Implements IDisposable
        Public ReadOnly Drives As New WinDrives()
        Public ReadOnly Bench As New B310Bench()
        Public ReadOnly Ctrl As clsB310Controller
        ''' <summary>The master's end of the pty pair whose other end is COM2.</summary>
        Public ReadOnly Master As String
        Public ReadOnly TcpPort As Integer
        ''' <summary>The shipped BF510 unit settings (AFSAddress=2, ModbusAddress=1).</summary>
        Public ReadOnly Unit As String
        Private ReadOnly mCwd As String = Environment.CurrentDirectory
        Private ReadOnly mSocat As Process

        Public Sub New()
            Seed(Drives.Root)
            Unit = File.ReadAllText(Drives.Real("C:\DORVONIA\Locked\BF510CONTROL.DEF"))
            ' The program runs in the folder of its COM ports; the serial link opens COM2 there.
            Environment.CurrentDirectory = Bench.Folder
            Master = Path.Combine(Bench.Folder, "SCADA")
            mSocat = Process.Start("socat", "pty,raw,echo=0,link=" & Path.Combine(Bench.Folder, "COM2") & " pty,raw,echo=0,link=" & Master)
            Assert.True(B310Bench.WaitFor(Function() File.Exists(Master) And File.Exists(Path.Combine(Bench.Folder, "COM2")), 10))
            Dim probe As New TcpListener(Net.IPAddress.Loopback, 0)
            probe.Start()
            TcpPort = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
            probe.Stop()

            Dim bus As New clsB310ControlBus(1, 38400)
            Globals.GetField("objControlBus").SetValue(Nothing, bus)
            Ctrl = bus.Controllers(0)
            Assert.True(B310Bench.WaitFor(Function() Ctrl.Active, 20), "the unit did not answer")
            CType(Globals.GetField("objController").GetValue(Nothing), clsB310Controller())(0) = Ctrl
            Globals.GetField("bHasHdw").SetValue(Nothing, True)
        End Sub

        Private Shared Sub Seed(ByVal Root As String, <CallerFilePath> Optional ByVal Here As String = "")
            Process.Start("sh", """" & Path.GetFullPath(Path.Combine(Path.GetDirectoryName(Here), "..", "..", "stubs", "seed-drives.sh")) & """ """ & Root & """").WaitForExit()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            CType(Globals.GetField("objControlBus").GetValue(Nothing), clsB310ControlBus).Dispose()
            If Not mSocat.HasExited Then mSocat.Kill()
            Environment.CurrentDirectory = mCwd
            Bench.Dispose()
            Drives.Dispose()
        End Sub
    End Class

    Private ReadOnly P As Program

    Public Sub New(ByVal Fixture As Program)
        P = Fixture
    End Sub

    ''' <summary>
    ''' Stores SCADAMode (1 AFS serial, 2 Modbus serial, 3 Modbus socket) with comm port 2 and the test's TCP
    ''' port in the main settings file, the Modbus address in the unit's (beside its shipped AFS address 2), reads
    ''' them back and sets the unit's SCADA link up, as the program does.
    ''' </summary>
    Private Sub Link(ByVal Mode As Integer, Optional ByVal ModbusAddress As Integer = 1)
        P.Drives.Put("D:\Active\DORVONIA.CFG", "[NBSMAIN]" & vbCrLf & "Language=English" & vbCrLf & "SCADAMode=" & Mode & vbCrLf &
                     "SCADACommPort=2" & vbCrLf & "SCADATCPPort=" & P.TcpPort & vbCrLf & "[END]" & vbCrLf)
        P.Drives.Put("D:\Active\CONTROL0.CFG", P.Unit.Replace("ModbusAddress=1" & vbCrLf, "ModbusAddress=" & ModbusAddress & vbCrLf))
        Module1.GetMethod("FillMainIni").Invoke(Nothing, Nothing)
        Module1.GetMethod("FillUnitIni").Invoke(Nothing, {0})
        Module1.GetMethod("SetBioCmd").Invoke(Nothing, {0})
        ' A serial link's worker starts by clearing what the port holds.
        Thread.Sleep(500)
    End Sub

    ''' <summary>Sends Req on the master's end of COM2 and returns what came back until Done held, or in 3 s.</summary>
    Private Function Ask(ByVal Req() As Byte, ByVal Done As Func(Of List(Of Byte), Boolean)) As List(Of Byte)
        Dim got As New List(Of Byte)
        Using fs As New FileStream(P.Master, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite, 1)
            fs.Write(Req, 0, Req.Length)
            fs.Flush()
            Dim buf(255) As Byte
            Dim until As Date = Now.AddSeconds(3)
            While Not Done(got) And Now < until
                Dim r As Task(Of Integer) = fs.ReadAsync(buf, 0, buf.Length)
                If Not r.Wait(until - Now) Then Exit While
                got.AddRange(buf.Take(r.Result))
            End While
        End Using
        Return got
    End Function

    Private Shared Function Sng(ByVal b As IList(Of Byte), ByVal At As Integer) As Single
        Return BitConverter.ToSingle(New Byte() {b(At + 3), b(At + 2), b(At + 1), b(At)}, 0)
    End Function

    <Fact>
    Public Sub ModbusSerial_ReadsPVsAndWritesASetPoint()
        Dim temp As clsB310Loop = P.Ctrl.Loops(1)
        Link(2)
        ' Unit address 1: registers 0..3 are the PVs of loops 0 and 1.
        Dim reply As List(Of Byte) = Ask({1, 3, 0, 0, 0, 4, 68, 9}, Function(b) b.Count >= 13)
        Assert.Equal(New Byte() {1, 3, 8}, reply.Take(3).ToArray())
        Assert.InRange(Sng(reply, 7), temp.CurrValue - 2, temp.CurrValue + 2)
        ' Registers 66/67: loop 1's setpoint, 30.5.
        reply = Ask({1, 16, 0, 66, 0, 2, 4, 65, 244, 0, 0, 35, 136}, Function(b) b.Count >= 8)
        Assert.Equal(New Byte() {1, 16, 0, 66, 0, 2}, reply.Take(6).ToArray())
        Assert.Equal(30.5F, temp.SetPoint)
        ' The unit holds it too: it is still there after polls of the unit.
        Thread.Sleep(1500)
        Assert.Equal(30.5F, temp.SetPoint)
    End Sub

    <Fact>
    Public Sub AfsSerial_AfterASocketStart_AnswersAtItsEvenAddressAlsoOnceReopened()
        Dim names As Func(Of List(Of Byte), Boolean) = Function(b) b.Contains(13)
        ' A start in socket mode, then AFS chosen on the setup screen.
        Link(3)
        Link(1)
        ' "RA" at address 2: the name row of loops 0..9 (82 bytes, from address 2 + 128).
        Dim reply As List(Of Byte) = Ask({2, 82, 65, 13}, names)
        Assert.Equal(82, reply.Count)
        Assert.Equal({130, 76, 111, 111, 112}, reply.Take(5).Select(Function(c) CInt(c)))
        ' frmMain's timer sets the comm port again after a minute without requests, which opens it anew.
        P.Ctrl.SCADAPortObj.SCADACommPort = 2
        Thread.Sleep(500)
        Assert.Equal(82, Ask({2, 82, 65, 13}, names).Count)
    End Sub

    <Fact>
    Public Sub ModbusTcp_AnswersTheUnitAddressAndShowsTheLinkActive()
        Dim agit As clsB310Loop = P.Ctrl.Loops(0)
        ' A unit address the unit has had on no serial link.
        Link(3, 5)
        Assert.False(P.Ctrl.SCADAPortObj.SCADA_Active)
        Using client As New TcpClient("127.0.0.1", P.TcpPort)
            Dim s As NetworkStream = client.GetStream()
            s.ReadTimeout = 5000
            ' Unit id 5, registers 0..3: the PVs of loops 0 and 1.
            s.Write(New Byte() {0, 9, 0, 0, 0, 6, 5, 3, 0, 0, 0, 4}, 0, 12)
            Dim reply() As Byte = New BinaryReader(s).ReadBytes(17)
            Assert.Equal(New Byte() {0, 9, 0, 0, 0, 11, 5, 3, 8}, reply.Take(9).ToArray())
            Assert.InRange(Sng(reply, 9), agit.CurrValue - 10, agit.CurrValue + 10)
        End Using
        ' What the setup screen's indicator shows (through frmMain's timer).
        Assert.True(P.Ctrl.SCADAPortObj.SCADA_Active)
    End Sub

End Class
