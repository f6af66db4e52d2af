' Writes a five-output, five-phase sterilize sequence to a temp file, loads it onto the shared bus
' controller, and steps it one second at a time to check phase changes and module 0's output
' percentages. Every test in the class uses the one controller from the Bus fixture, so any loop
' or controller state a test changes must be put back in Finally. A sequence must go through
' LoadSequence before its phases are checked.
Imports System.Threading
Imports B310CTRL
Imports SequenceController

''' <summary>
''' The sterilize sequencer as frmMain joins it: a file written by WriteSeqConfig, read by
''' New clsSequencer(controller, file), driving a controller of the B310 bus (COM1 on the stand-in).
''' </summary>
<Collection("B310 stand-in")>
Public Class SequencerTests
    Implements IClassFixture(Of SequencerTests.Bus)

    Public Class Bus
        Implements IDisposable
        Public ReadOnly Bench As New B310Bench()
        Public ReadOnly ControlBus As clsB310ControlBus
        Public ReadOnly Ctrl As clsB310Controller

        Public Sub New()
            Dim cwd As String = Environment.CurrentDirectory
            ' The current directory points at the bench folder only while the bus is built, then
            ' goes back to what it was.
            Environment.CurrentDirectory = Bench.Folder
            ControlBus = New clsB310ControlBus(1, 38400)
            Environment.CurrentDirectory = cwd
            Ctrl = ControlBus.Controllers(0)
            ' Waits until the controller has reported a unit type, which stays -1 until then.
            B310Bench.WaitFor(Function() Ctrl.UnitType <> -1, 20)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ControlBus.Dispose()
            Bench.Dispose()
        End Sub
    End Class

    Private ReadOnly Ctrl As clsB310Controller

    Public Sub New(ByVal Fixture As Bus)
        Ctrl = Fixture.Ctrl
    End Sub

    ''' <summary>
    ''' Outputs 1..4 on module 0 devices 0..3 (4 and 5 are CTRL on loop 1: below and above its
    ''' set point) and the phases Growth (START), Drain (TIME 3), Heat (CVG loop 0 at 30),
    ''' Steril (TIME 10, hold at 100 on the temperature loop) and Cool (TIME 1000).
    ''' </summary>
    Private Shared Function WriteSequence() As String
        Dim seq As New clsSequencer(5, 5)
        ' A GUID in the name gives each call its own file, so tests never read each other's
        ' sequence.
        Dim file As String = Path.Combine(Path.GetTempPath(), "seq" & Guid.NewGuid().ToString("N") & ".xml")
        ' One row per phase and one column per output. modes(2)(1) is Drain's setting for output
        ' 2, which is "OFF".
        Dim modes()() As String = {
            New String() {"DEF", "DEF", "DEF", "DEF", "DEF"},
            New String() {"ON", "OFF", "DEF", "CTRL", "CTRL"},
            New String() {"DEF", "ON", "OFF", "OFF", "OFF"},
            New String() {"OFF", "OFF", "OFF", "OFF", "OFF"},
            New String() {"OFF", "OFF", "ON", "OFF", "OFF"}}
        Dim names() As String = {"Growth", "Drain", "Heat", "Steril", "Cool"}
        Dim trig() As String = {"START", "TIME", "CVG", "TIME", "TIME"}

        For d As Integer = 1 To 5
            With seq.Output(d)
                .Name = "Y-" & d
                .OutMod = 0
                ' Output d drives device d - 1, so Pct(3) reads output 4.
                .OutDev = d - 1
                .Period = 2000
                .CtrlLoop = If(d >= 4, 1, -1)
                .CtrlSP = If(d = 4, 500, 0)
            End With
        Next
        For p As Integer = 1 To 5
            With seq.Phase(p)
                .Name = names(p - 1)
                .TrigMode = trig(p - 1)
                ' Only Drain (3 s) and Steril (10 s) get short times. Every other phase gets 1000
                ' s.
                .PhaseTime = If(p = 2, 3, If(p = 4, 10, 1000))
                .TrigLoop = If(p = 3, 0, -1)
                .TrigValue = If(p = 3, 30, If(p = 4, 100, 0))
                ' Cool's next phase wraps back to Growth. Every phase but Growth aborts to Cool,
                ' which AbortGoesToTheAbortPhaseAndIsSaved expects.
                .NextPhase = If(p = 5, 1, p + 1)
                .AbortPhase = If(p = 1, 1, 5)
                For d As Integer = 1 To 5
                    .OutMode(d) = modes(p - 1)(d - 1)
                    ' Output 2 is the only one at 50 %, so Heat's ON shows as 50 on device 1.
                    .OutPct(d) = If(d = 2, 50, 100)
                Next
            End With
        Next
        seq.WriteSeqConfig(file)
        Return file
    End Function

    ''' <summary>
    ''' The sequence loaded on the bus controller and past the start-up hold that TickNSecond
    ''' counts down first.
    ''' </summary>
    Private Function LoadSequence(ByVal File As String) As clsSequencer
        Dim seq As New clsSequencer(Ctrl, File)
        seq.TickNSecond(20)
        Return seq
    End Function

    Private Function Pct(ByVal Dev As Integer) As Single
        Return Ctrl.HdwModules(0).GetSPWMOutPct(Dev)
    End Function

    Private Sub Tick(ByVal seq As clsSequencer, ByVal Times As Integer)
        For i As Integer = 1 To Times
            seq.TickNSecond(1)
        Next
    End Sub

    <Fact>
    Public Sub WrittenSequenceReadsBackTheSame()
        ' No controller is needed just to read the file back.
        Dim back As New clsSequencer(Nothing, WriteSequence())

        Assert.Equal(5, back.GetNumOutputs)
        Assert.Equal(5, back.GetNumPhases)
        Assert.Equal(1, back.CurrentPhase)
        Assert.Equal("Y-4", back.Output(4).Name)
        Assert.Equal(3, back.Output(4).OutDev)
        Assert.Equal(1, back.Output(4).CtrlLoop)
        Assert.Equal(500.0F, back.Output(4).CtrlSP)
        Assert.Equal(2000, back.Output(4).Period)
        Dim heat As clsPhase = back.GetPhaseByName("Heat")
        Assert.Equal("CVG", heat.TrigMode)
        Assert.Equal(0, heat.TrigLoop)
        Assert.Equal(30.0F, heat.TrigValue)
        Assert.Equal(4, heat.NextPhase)
        Assert.Equal(5, heat.AbortPhase)
        Assert.Equal(3, back.Phase(2).PhaseTime)
        Assert.Equal("CTRL", back.Phase(2).OutMode(4))
        Assert.Equal(50.0F, back.Phase(2).OutPct(2))
        ' Asking for output 6, beyond the five written, gives "NO OUTPUT".
        Assert.Equal("NO OUTPUT", back.Phase(2).OutMode(6))
    End Sub

    <Fact>
    Public Sub TimeTriggerMovesPhasesAndSetsOutputs()
        Dim seq As clsSequencer = LoadSequence(WriteSequence())

        ' Growth's START trigger does not fire on ticks alone. Only Start moves the sequence on.
        Tick(seq, 2)
        Assert.Equal(1, seq.CurrentPhase)
        seq.Start()
        Assert.Equal(2, seq.CurrentPhase)

        ' Drain: ON, OFF, DEF, CTRL below its set point, CTRL above it.
        Tick(seq, 1)
        Assert.True(B310Bench.WaitFor(Function() Pct(0) > 99.9 And Pct(1) < 0.1 And Pct(3) > 99.9 And Pct(4) < 0.1, 5))
        ' Drain's TIME 3 runs out on the third tick after Start, so the phase is still 2 after two
        ' ticks and 3 after the third.
        Tick(seq, 1)
        Assert.Equal(2, seq.CurrentPhase)
        Tick(seq, 1)
        Assert.Equal(3, seq.CurrentPhase)

        ' Heat: the first device is released, the second runs at half its period.
        Assert.True(B310Bench.WaitFor(Function() Pct(0) < 0.1 And Math.Abs(Pct(1) - 50) < 0.1, 5))
    End Sub

    <Fact>
    Public Sub ValueTriggerWaitsForTheLoop()
        Dim seq As clsSequencer = LoadSequence(WriteSequence())
        seq.Start()
        Tick(seq, 3)
        Assert.Equal(3, seq.CurrentPhase)
        ' Finally turns loop 0 back off, so a failed test does not leave it running on the shared
        ' controller.
        Try
            Tick(seq, 5)
            ' Five more ticks without the loop at 30 still leave Heat in place, even though its
            ' 1000 s time is far off.
            Assert.Equal(3, seq.CurrentPhase)

            ' The set point of 40 lies above Heat's trigger of 30, so the loop can reach it and
            ' fire the CVG trigger.
            Ctrl.Loops(0).SetPoint = 40
            Ctrl.Loops(0).ControlMode = clsB310Loop.ContMode.CM_AUTO
            Assert.True(B310Bench.WaitFor(Function() Ctrl.Loops(0).CurrValue >= 30, 15))
            Tick(seq, 1)
            Assert.Equal(4, seq.CurrentPhase)
        Finally
            Ctrl.Loops(0).ControlMode = clsB310Loop.ContMode.CM_OFF
        End Try
    End Sub

    <Fact>
    Public Sub AbortGoesToTheAbortPhaseAndIsSaved()
        Dim file As String = WriteSequence()
        Dim seq As clsSequencer = LoadSequence(file)
        seq.Start()
        Tick(seq, 1)

        seq.Abort()

        Assert.Equal(5, seq.CurrentPhase)
        ' A sequencer read fresh from the file starts at phase 5, which shows Abort saved the
        ' phase.
        Assert.Equal(5, New clsSequencer(Nothing, file).CurrentPhase)
        Tick(seq, 1)
        ' In Cool, output 3 (device 2) is ON and output 1 is OFF.
        Assert.True(B310Bench.WaitFor(Function() Pct(2) > 99.9 And Pct(0) < 0.1, 5))
    End Sub

    <Fact>
    Public Sub MaintenanceHoldsAnOutputWhateverThePhase()
        Dim seq As clsSequencer = LoadSequence(WriteSequence())
        seq.Start()
        ' Drain sets output 1 ON and output 2 OFF. The maintenance modes give the opposite, 0 %
        ' and 100 %, which Pct checks.
        seq.Output(1).MaintMode = clsOutputCtrl.MaintModeCd.Open
        seq.Output(2).MaintMode = clsOutputCtrl.MaintModeCd.Close

        Tick(seq, 1)

        Assert.True(seq.IsMaintMode)
        Assert.True(B310Bench.WaitFor(Function() Pct(0) < 0.1 And Pct(1) > 99.9, 5))
        seq.CancelMaintMode()
        ' After CancelMaintMode, one tick brings back Drain's own settings.
        Tick(seq, 1)
        Assert.True(B310Bench.WaitFor(Function() Pct(0) > 99.9 And Pct(1) < 0.1, 5))
    End Sub

    <Fact>
    Public Sub ControllerAdvancesAStartedSequence()
        Dim seq As clsSequencer = LoadSequence(WriteSequence())
        seq.Start()
        ' No Tick call is made here. With the controller holding the sequencer, it moves the
        ' sequence on by itself, from Drain to Heat within the wait.
        Ctrl.SeqCtrlr = seq
        Try
            Assert.True(B310Bench.WaitFor(Function() seq.CurrentPhase = 3, 10))
        Finally
            ' The sequencer is detached again, so no later test's sequence is driven by this one.
            Ctrl.SeqCtrlr = Nothing
        End Try
    End Sub

End Class
