Imports System.Threading
Imports System.Windows.Forms
Imports B310CTRL
Imports DORVONIA.RalmeVo

''' <summary>
''' The Pumps screen as the Pumps button opens it (frmMain.ChangeScreen(4)), in the main window that
''' SetupScreenTests.Program starts against the B310 stand-in: the first panel's pump (Pump1, loop 2 of the BF510),
''' its buttons clicked and its speed and calibration amount typed on the number pad, on the UI thread. A test process
''' of its own (tests/run.sh).
''' </summary>
<Collection("B310 stand-in")>
Public Class PumpTests
    Implements IClassFixture(Of SetupScreenTests.Program)

    Private ReadOnly S As Screens
    Private ReadOnly Pump1 As clsB310Loop

    Public Sub New(ByVal Fixture As SetupScreenTests.Program)
        S = New Screens(Fixture)
        Pump1 = Screens.UnitLoop(2)
    End Sub

    ''' <summary>The Pumps screen, opened with the Pumps button unless it is open already; its first panel shows Pump1.</summary>
    Private Function Pumps() As frmPump
        Dim f As frmPump = S.OnUi(Function()
                                      If Not S.P.Main.MdiChildren.OfType(Of frmPump)().Any(Function(x) Not x.IsDisposed) Then S.P.Main.ChangeScreen(4)
                                      Return S.P.Main.MdiChildren.OfType(Of frmPump)().Single(Function(x) Not x.IsDisposed)
                                  End Function)
        Assert.Equal("Pump1", S.OnUi(Function() Find(Of Label)(f, "lblLoop1").Text))
        Return f
    End Function

    Private Sub Press(ByVal f As Form, ByVal Name As String)
        S.OnUi(Sub() Find(Of Button)(f, Name).PerformClick())
    End Sub

    <Fact>
    Public Sub APumpSetToManualRunsAtTheSpeedTypedOnThePad()
        Dim f As frmPump = Pumps()
        Press(f, "cmdManual1")
        Assert.Equal(clsB310Loop.ContMode.CM_MANUAL, Pump1.ControlMode)
        Assert.Equal("2", S.Saved(2, "ControlMode"))
        S.TypeOn(Find(Of Label)(f, "lblSetpt1"), "40")
        Assert.Equal(40.0F, Pump1.SetPoint)
        Assert.Equal("40", S.Saved(2, "Setpoint"))
        Assert.True(S.UnitGot(2, 2, 40.0F), "the unit was not sent the speed") ' SetPoint: register 2 of the loop
    End Sub

    <Fact>
    Public Sub ACalibrationAmountOverFifteenMinutesGivesAFifteenthOfItAsTheRate()
        Dim f As frmPump = Pumps()
        Press(f, "cmdCalibrate1")
        Press(f, "cmd15Min1")
        S.TypeOn(Find(Of TextBox)(f, "txtAmount1"), "30")
        Press(f, "cmdSet1")
        Assert.Equal(2.0, Pump1.PumpCalFlowRate)
        Assert.Equal("2", S.Saved(2, "CalFlowRate"))
        Assert.Equal(2.0, Val(S.OnUi(Function() Find(Of Label)(f, "lblCalVal1").Text)))
    End Sub

    <Fact>
    Public Sub ACalibrationRunCountsItsMinutesByTheClock()
        Dim f As frmPump = Pumps()
        Press(f, "cmdCalibrate1")
        Press(f, "cmd15Min1")
        ' Start shows the run's progress in a modal dialog until the run ends.
        Dim started As Date = Now
        S.OnUi(Sub() f.BeginInvoke(Sub() Find(Of Button)(f, "cmdStart1").PerformClick()))
        Dim wait As Form = Nothing
        Assert.True(B310Bench.WaitFor(Function()
                                          wait = S.OnUi(Function() Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x.Visible AndAlso x.Name = "frmPumpCal"))
                                          Return wait IsNot Nothing
                                      End Function, 10), "no calibration progress shows")
        Dim bar As ProgressBar = Find(Of ProgressBar)(wait, "ProgressBar1")
        Assert.Equal(15, S.OnUi(Function() bar.Maximum))

        ' The pump primes from the start, and the progress stays at 0 for the first minute.
        Thread.Sleep(5000)
        Assert.True(Pump1.Prime)
        Assert.Equal(0, S.OnUi(Function() bar.Value))
        Assert.True(B310Bench.WaitFor(Function() S.OnUi(Function() bar.Value) = 1, 70), "the progress did not move after a minute")
        Assert.InRange((Now - started).TotalSeconds, 60, 70)
        Assert.True(S.OnUi(Function() wait.Visible), "the run ended after a minute")

        ' Cancel ends the run and the prime.
        S.OnUi(Sub() Find(Of Button)(wait, "btnCancel").PerformClick())
        Assert.True(B310Bench.WaitFor(Function() Not Pump1.Prime, 5), "the pump still primes after Cancel")
    End Sub

    ''' <summary>
    ''' The Service screen (the setup screen's Service button opens it) on a unit whose three pumps are fixed-speed
    ''' pumps, all run by hand at 40 percent: the first and the third pump's rows show the same output.
    ''' </summary>
    <Fact>
    Public Sub ServiceScreen_FixedSpeedPumpsAtTheSameOutputShowTheSameValue()
        Dim pumps() As clsB310Loop = {Screens.UnitLoop(2), Screens.UnitLoop(3), Screens.UnitLoop(4)}
        Dim service As Form = Nothing
        Try
            For Each p As clsB310Loop In pumps
                p.LoopType = clsB310Loop.LpType.LT_FS_PUMP
                p.ControlMode = clsB310Loop.ContMode.CM_MANUAL
                p.OutPercent = 40
            Next
            Assert.True(B310Bench.WaitFor(Function() pumps.All(Function(p) p.OutPercent = 40), 10), "the pumps do not run at 40")
            service = S.OnUi(Function()
                                 Dim f As New frmService With {.MdiParent = S.P.Main, .Visible = False, .Unit = 0}
                                 f.Show()
                                 Return CType(f, Form)
                             End Function)
            Assert.True(B310Bench.WaitFor(Function() S.Shows(service, "lblFSP1Out") = "45.0", 10), "the first pump shows " & S.Shows(service, "lblFSP1Out"))
            Assert.Equal("45.0", S.Shows(service, "lblFSP3Out"))
        Finally
            If service IsNot Nothing Then S.OnUi(Sub() service.Close())
            For Each p As clsB310Loop In pumps
                p.ControlMode = clsB310Loop.ContMode.CM_OFF
                p.LoopType = clsB310Loop.LpType.LT_VSPUMP
            Next
        End Try
    End Sub

End Class
