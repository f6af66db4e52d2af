Imports System.Reflection
Imports System.Windows.Forms
Imports B310CTRL
Imports DORVONIA.RalmeVo

''' <summary>
''' The Calibrate screen as the Calibrate button opens it (frmMain.ChangeScreen(1)), in the main window that
''' SetupScreenTests.Program starts against the B310 stand-in: a loop picked in its list, zero and span typed on the
''' number pad and set with its buttons, on the UI thread. A test process of its own (tests/run.sh).
''' </summary>
<Collection("B310 stand-in")>
Public Class CalibrationTests
    Implements IClassFixture(Of SetupScreenTests.Program)

    Private ReadOnly S As Screens

    Public Sub New(ByVal Fixture As SetupScreenTests.Program)
        S = New Screens(Fixture)
    End Sub

    ''' <summary>The Calibrate screen opened by its button, with pH-1 picked in its list and its zero and span panel up.</summary>
    Private Function PickPh1() As frmCalib
        Dim c As frmCalib = S.OnUi(Function()
                                       S.P.Main.ChangeScreen(1)
                                       Return S.P.Main.MdiChildren.OfType(Of frmCalib)().Single(Function(x) Not x.IsDisposed)
                                   End Function)
        Dim list As ListBox = Find(Of ListBox)(c, "ListBox1")
        S.OnUi(Sub() list.SelectedIndex = list.FindStringExact("pH-1"))
        Assert.True(B310Bench.WaitFor(Function() S.OnUi(Function() Find(Of Button)(c, "cmdZero").Visible), 5), "the zero and span panel does not show")
        Return c
    End Function

    <Fact>
    Public Sub APh1ZeroAndSpanTypedOnThePadReachTheUnitAndItsFile()
        Dim ph As clsB310Loop = Screens.UnitLoop(5)
        Dim c As frmCalib = PickPh1()

        ' The zero: the reading becomes the value typed, by the zero standard the unit and the file get. The reading
        ' still moves (the stand-in controls pH), so it is taken as Zero is pressed, not before the typing.
        Dim reading As Single, zero As Single = ph.ZeroStandard
        S.TypeOn(Find(Of TextBox)(c, "txtZero"), "6.5")
        S.OnUi(Sub()
                   reading = ph.CurrValue
                   Find(Of Button)(c, "cmdZero").PerformClick()
               End Sub)
        Assert.InRange(ph.ZeroStandard, zero + 6.5F - reading - 0.1F, zero + 6.5F - reading + 0.1F)
        Assert.True(S.UnitGot(5, 40, ph.ZeroStandard), "the unit was not sent the zero standard") ' ZeroStandard: register 40 of the loop
        Assert.Equal(ph.ZeroStandard, CSng(S.Saved(5, "ZeroStandard")), 4)

        ' The span: the gain scales the reading above the zero to the value typed.
        Dim gain As Single = ph.CalSpanGain
        S.TypeOn(Find(Of TextBox)(c, "txtSpan"), "8")
        S.OnUi(Sub() Find(Of Button)(c, "cmdSpan").PerformClick())
        Assert.NotEqual(gain, ph.CalSpanGain)
        Assert.True(S.UnitGot(5, 38, ph.CalSpanGain), "the unit was not sent the span gain") ' CalSpanGain: register 38
        Assert.Equal(ph.CalSpanGain, CSng(S.Saved(5, "CalSpanGain")), 4)
    End Sub

    <Fact>
    Public Sub TheLoopPickedStaysWhenThePadsCloseActivatesTheScreenAgain()
        Dim ph As clsB310Loop = Screens.UnitLoop(5)
        Dim c As frmCalib = PickPh1()

        ' Windows activates the screen again as the pad closes (Mono does not): Activated runs.
        Dim activated As MethodInfo = GetType(Form).GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim reading As Single, zero As Single = ph.ZeroStandard
        S.TypeOn(Find(Of TextBox)(c, "txtZero"), "6.5")
        S.OnUi(Sub() activated.Invoke(c, {EventArgs.Empty}))
        Assert.Equal("pH-1", S.Shows(c, "lblLoop"))
        S.OnUi(Sub()
                   reading = ph.CurrValue
                   Find(Of Button)(c, "cmdZero").PerformClick()
               End Sub)
        Assert.InRange(ph.ZeroStandard, zero + 6.5F - reading - 0.1F, zero + 6.5F - reading + 0.1F)
    End Sub

End Class
