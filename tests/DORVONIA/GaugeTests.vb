Imports System.Windows.Forms
Imports B310CTRL
Imports DORVONIA.RalmeVo

''' <summary>
''' The loop gauge as the program opens it, in the main window that SetupScreenTests.Program starts against the B310
''' stand-in: frmMain.CallGauge opening frmGauge for a loop, its buttons clicked and the setpoint typed on the number
''' pad, on the UI thread. A test process of its own (tests/run.sh).
''' </summary>
<Collection("B310 stand-in")>
Public Class GaugeTests
    Implements IClassFixture(Of SetupScreenTests.Program)

    Private ReadOnly P As SetupScreenTests.Program
    Private ReadOnly S As Screens

    Public Sub New(ByVal Fixture As SetupScreenTests.Program)
        P = Fixture
        S = New Screens(Fixture)
    End Sub

    ''' <summary>Opens the gauge of loop Lp as the program does (CallGauge); returns it once it shows the loop's name.</summary>
    Private Function Gauge(ByVal Lp As Integer, ByVal Name As String) As Form
        Dim g As Form = S.OnUi(Function()
                                   P.Main.CallGauge(Lp)
                                   Return P.Main.MdiChildren.Single(Function(f) f.GetType().Name = "frmGauge" AndAlso f.Visible)
                               End Function)
        Assert.True(B310Bench.WaitFor(Function() S.Shows(g, "lblLpName") = Name, 10), "the gauge does not show " & Name)
        Return g
    End Function

    ''' <summary>Presses a button of the gauge, as a touch can only where it lies within the gauge.</summary>
    Private Sub Press(ByVal g As Form, ByVal Name As String)
        S.OnUi(Sub()
                   Dim b As Control = Find(Of Control)(g, Name)
                   Assert.True(g.ClientRectangle.Contains(g.RectangleToClient(b.RectangleToScreen(b.ClientRectangle))), Name & " lies outside the gauge")
                   CType(b, Button).PerformClick()
               End Sub)
    End Sub

    ''' <summary>Touches the gauge's setpoint box, which opens the number pad, and types Value on it.</summary>
    Private Sub TypeSetpoint(ByVal g As Form, ByVal Value As String)
        ' The box takes a touch once the gauge's refresh shows it enabled (white, not grey).
        Assert.True(B310Bench.WaitFor(Function() S.OnUi(Function() Find(Of Control)(g, "txtSetpoint").BackColor <> Drawing.Color.LightGray), 10), "the setpoint box stays grey")
        S.TypeOn(Find(Of Control)(g, "txtSetpoint"), Value)
    End Sub

    <Fact>
    Public Sub GaugeShowsTheLoopAndSendsModeAndSetpointToTheController()
        Dim temp As clsB310Loop = Screens.UnitLoop(1)
        Dim g As Form = Gauge(1, "Temp")

        ' Off: the stand-in stops the output and the temperature falls; the gauge follows it.
        Press(g, "cmdOFF")
        Assert.Equal(clsB310Loop.ContMode.CM_OFF, temp.ControlMode)
        Assert.Equal("0", S.Saved(1, "ControlMode"))
        Assert.True(B310Bench.WaitFor(Function() Val(S.Shows(g, "lblCurrVal")) < 33, 20), "the gauge did not follow the falling PV")

        ' Auto with a new setpoint typed on the pad: the stand-in drives the temperature up to it.
        Press(g, "cmdAuto")
        TypeSetpoint(g, "45")
        Assert.Equal(45.0F, temp.SetPoint)
        Assert.Equal("45", S.Saved(1, "Setpoint"))
        Assert.Equal("1", S.Saved(1, "ControlMode"))
        Assert.True(B310Bench.WaitFor(Function() Val(S.Shows(g, "lblCurrVal")) > 43, 20), "the gauge did not follow the PV up to the new setpoint")

        ' Reopened, the gauge shows what was set.
        g = Gauge(1, "Temp")
        Assert.Equal(45.0, Val(S.Shows(g, "txtSetpoint")))

        ' Manual (a gas loop offers it outside maintenance mode) takes an output on the pad.
        g = Gauge(9, "Air   (1)")
        Press(g, "cmdManual")
        Assert.Equal(clsB310Loop.ContMode.CM_MANUAL, Screens.UnitLoop(9).ControlMode)
        TypeSetpoint(g, "30")
        Assert.Equal(30.0F, Screens.UnitLoop(9).SetPoint)
        Assert.Equal("2", S.Saved(9, "ControlMode"))
        Assert.Equal("30", S.Saved(9, "Setpoint"))
    End Sub

    ''' <summary>
    ''' On a gas loop of a unit not in Fermentation mode, the gauge's gas boxes choose the unit's gas mix mode, which
    ''' its settings keep (GasMixMode of D:\Active\CONTROL0.CFG): O2 is 3 and Air is 1.
    ''' </summary>
    <Fact>
    Public Sub GasLoopGauge_TheGasChosenIsKeptInTheUnitSettings()
        Dim units As Array = CType(GetType(frmMain).Assembly.GetType("DORVONIA.RalmeVo.Globals").GetField("UnitIni").GetValue(Nothing), Array)
        Dim before As Object = units.GetValue(0)
        Dim unit As ValueType = CType(units.GetValue(0), ValueType)
        unit.GetType().GetField("ControlMode").SetValue(unit, "Cell Culture")
        S.OnUi(Sub() units.SetValue(unit, 0))
        Try
            Dim g As Form = Gauge(9, "Air   (1)")
            S.Touch(Find(Of CheckBox)(g, "chkO2"))
            Assert.Equal("GasMixMode=3", File.ReadAllLines(P.Drives.Real("D:\Active\CONTROL0.CFG")).First(Function(l) l.StartsWith("GasMixMode=")))
            S.Touch(Find(Of CheckBox)(g, "chkAir"))
            Assert.Equal("GasMixMode=1", File.ReadAllLines(P.Drives.Real("D:\Active\CONTROL0.CFG")).First(Function(l) l.StartsWith("GasMixMode=")))
        Finally
            S.OnUi(Sub() units.SetValue(before, 0))
        End Try
    End Sub

    ''' <summary>
    ''' The overlay gas screen (frmOvrly, which CallGauge opens for a mix loop) on the gas loops Air, O2, N2 and CO2
    ''' (9 to 12) left in 4-gas control: in Fermentation mode, which offers no 4-gas, it turns all four off.
    ''' </summary>
    <Fact>
    Public Sub OverlayScreenInFermentationMode_TurnsAllFourGasLoopsOutOf4Gas()
        For lp As Integer = 9 To 12
            Screens.UnitLoop(lp).ControlMode = clsB310Loop.ContMode.CM_4GAS
        Next
        Dim mix As Form = S.OnUi(Function()
                                     Dim f As New frmOvrly With {.MdiParent = P.Main, .Visible = False, .UnitNum = 0, .LoopNum = 9}
                                     f.Show()
                                     Return CType(f, Form)
                                 End Function)
        Try
            For lp As Integer = 9 To 12
                Assert.Equal(clsB310Loop.ContMode.CM_OFF, Screens.UnitLoop(lp).ControlMode)
                Assert.Equal("0", S.Saved(lp, "ControlMode"))
            Next
        Finally
            S.OnUi(Sub() mix.Close())
        End Try
    End Sub

End Class
