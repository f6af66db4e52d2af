Imports System.Threading
Imports System.Windows.Forms
Imports B310CTRL
Imports DORVONIA.RalmeVo
Imports SequenceController

''' <summary>
''' Jobs that test loop kinds, on the loops of the shipped BF510 configuration: the main window started against the
''' B310 stand-in on drives seeded from the shipped data (as the setup screen's tests start it, here with two units),
''' its screens opened with the main window's buttons on its UI thread. A main window ends its process when it closes:
''' these run in a test process of their own.
''' </summary>
<Collection("B310 stand-in")>
Public Class LoopKindTests
    Implements IClassFixture(Of LoopKindTests.TwoUnits)

    Public Class TwoUnits
        Inherits SetupScreenTests.Program
        Public Sub New()
            MyBase.New(2)
        End Sub
    End Class

    Private ReadOnly P As SetupScreenTests.Program

    Public Sub New(ByVal Fixture As TwoUnits)
        P = Fixture
    End Sub

    ''' <summary>A field of the program's Globals module.</summary>
    Private Shared Function Globals(ByVal Name As String) As Object
        Return GetType(frmMain).Assembly.GetType("DORVONIA.RalmeVo.Globals").GetField(Name).GetValue(Nothing)
    End Function

    ''' <summary>Runs Act on the UI thread; returns the screen (the main window's child form) of type T.</summary>
    Private Function OnUI(Of T As Form)(ByVal Act As Action) As T
        Dim f As T = CType(P.Main.Invoke(Function()
                                             Act()
                                             Return P.Main.MdiChildren.OfType(Of T)().FirstOrDefault()
                                         End Function), T)
        Assert.Null(P.Failed)
        Return f
    End Function

    Private Shared Sub Pick(ByVal Box As ComboBox, ByVal Item As String)
        Box.SelectedIndex = Box.Items.Cast(Of Object)().ToList().FindIndex(Function(x) x.ToString() = Item)
    End Sub

    Private Function Items(ByVal Box As ComboBox) As String()
        Return CType(P.Main.Invoke(Function() Box.Items.Cast(Of Object)().Select(Function(x) x.ToString()).ToArray()), String())
    End Function

    <Fact>
    Public Sub Cascade_PH1ToAgit_ReachesTheUnitAndIsKeptAfterLeavingTheScreen()
        Dim casc As frmCasc1 = OnUI(Of frmCasc1)(Sub() Find(Of Button)(P.Main, "btnCasc").PerformClick())
        Dim source As ComboBox = Find(Of ComboBox)(casc, "cboLpFrom")
        Dim slave As ComboBox = Find(Of ComboBox)(casc, "cboLp1")
        Assert.Contains("pH-1", Items(source))
        Assert.Contains("DO-1", Items(source))

        OnUI(Of frmCasc1)(Sub() Pick(source, "DO-1"))
        Assert.DoesNotContain("Agit", Items(slave))
        OnUI(Of frmCasc1)(Sub() Pick(source, "pH-1"))
        Assert.Contains("Agit", Items(slave))
        OnUI(Of frmCasc1)(Sub()
                              Pick(slave, "Agit")
                              Find(Of Button)(casc, "cmdActive1").PerformClick()
                          End Sub)
        ' Leaving the screen saves the cascade: Agit (loop 0, block at 256) takes pH-1 (loop 5) as its source
        ' (+57) and its flags (+58) get the enable bit.
        OnUI(Of Form)(Sub() Find(Of Button)(P.Main, "btnMain").PerformClick())
        Assert.True(B310Bench.WaitFor(Function() P.Bench.SimOutput().Contains("unit 0 reg 313 = 5"), 10))
        Assert.True(B310Bench.WaitFor(Function() (CInt(P.Bench.SimOutput().Last(Function(l) l.StartsWith("unit 0 reg 314 = ")).Substring(17)) And 1) = 1, 10))

        casc = OnUI(Of frmCasc1)(Sub() Find(Of Button)(P.Main, "btnCasc").PerformClick())
        OnUI(Of frmCasc1)(Sub() Pick(Find(Of ComboBox)(casc, "cboLpFrom"), "pH-1"))
        Assert.Equal("Agit", CStr(P.Main.Invoke(Function() Find(Of ComboBox)(casc, "cboLp1").Text)))
        Assert.Equal("Yes", CStr(P.Main.Invoke(Function() Find(Of Button)(casc, "cmdActive1").Text)))
    End Sub

    <Fact>
    Public Sub Sterilize_SterilTimeHoldsWhileTempIsBelowTheResetTemperature()
        Dim ster As frmSterilize = OnUI(Of frmSterilize)(Sub() Find(Of Button)(P.Main, "btnSteril").PerformClick())
        ' Drain 0 min, Heat A up to 38, Heat B up to 39, Steril 1 min with reset temperature 32.
        OnUI(Of frmSterilize)(Sub()
                                  For Each v As String() In {({"txtCoolB", "38.5"}), ({"txtHeatB", "38"}), ({"txtSterTemp", "39"}), ({"txtReset", "32"}), ({"txtSterTime", "1"}), ({"txtDrainTime", "0"})}
                                      Find(Of TextBox)(ster, v(0)).Text = v(1)
                                  Next
                                  Find(Of Button)(ster, "cmdStart").PerformClick()
                              End Sub)
        Dim seq As clsSequencer = CType(Globals("gobjSeq"), clsSequencer())(0)
        Dim temp As clsB310Loop = Screens.UnitLoop(1)
        Assert.Equal("Temp", temp.LpName)
        Dim steril As Integer = Enumerable.Range(1, seq.GetNumPhases).First(Function(n) seq.Phase(n).Name = "Steril")
        Try
            temp.SetPoint = 40
            Assert.True(B310Bench.WaitFor(Function() seq.CurrentPhase = steril, 30), "phase " & seq.CurrentPhase)

            temp.SetPoint = 30
            Thread.Sleep(15000)
            Assert.Equal(steril, seq.CurrentPhase)
            Assert.InRange(seq.CurrentPhaseTimer, 0, 2)

            temp.SetPoint = 35
            Assert.True(B310Bench.WaitFor(Function() seq.CurrentPhaseTimer >= 10 Or seq.CurrentPhase <> steril, 20), "timer " & seq.CurrentPhaseTimer)
        Finally
            temp.SetPoint = 37
            seq.Abort()
        End Try
    End Sub

    <Fact>
    Public Sub Sterilize_GrowthSetpointOnUnit2sScreen_ChangesUnit2sTempLoop()
        Dim loops As clsB310Loop(,) = CType(Globals("goLoops"), clsB310Loop(,))
        Dim S As New Screens(P)
        ' The second unit's button shows once the bus has found that unit.
        Assert.True(B310Bench.WaitFor(Function() CBool(P.Main.Invoke(Function() Find(Of Button)(P.Main, "btnUnit2").Visible)), 60))
        OnUI(Of Form)(Sub() Find(Of Button)(P.Main, "btnUnit2").PerformClick())
        Try
            Dim ster As frmSterilize = OnUI(Of frmSterilize)(Sub() Find(Of Button)(P.Main, "btnSteril").PerformClick())
            S.TypeOn(Find(Of TextBox)(ster, "txtGrowthSP"), "38")
            Assert.Equal(38.0F, loops(1, 1).SetPoint)
            Assert.Equal(37.0F, loops(0, 1).SetPoint)
        Finally
            loops(0, 1).SetPoint = 37
            loops(1, 1).SetPoint = 37
            OnUI(Of Form)(Sub()
                              Find(Of Button)(P.Main, "btnMain").PerformClick()
                              Find(Of Button)(P.Main, "btnUnit1").PerformClick()
                          End Sub)
        End Try
    End Sub

End Class
