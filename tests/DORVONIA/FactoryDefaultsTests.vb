Imports System.Threading
Imports System.Windows.Forms
Imports B310CTRL
Imports DORVONIA.RalmeVo

''' <summary>
''' The setup screen's settings Save, Load Default and hardware lists, in the main window the setup
''' screen tests start (SetupScreenTests.Program), in a test process of their own (tests/run.sh).
''' </summary>
<Collection("B310 stand-in")>
Public Class FactoryDefaultsTests
    Implements IClassFixture(Of SetupScreenTests.Program)

    Private ReadOnly P As SetupScreenTests.Program

    Public Sub New(ByVal Fixture As SetupScreenTests.Program)
        P = Fixture
    End Sub

    ''' <summary>
    ''' Opens the setup screen as the Setup button does (ChangeScreen(8)), runs Act on it on the UI
    ''' thread and answers each message box it opens with Answer (Yes), or OK where it has no such button.
    ''' </summary>
    Private Sub OnSetup(ByVal Answer As String, ByVal Act As Action(Of frmTabSetup))
        P.Main.Invoke(Sub()
                          Dim t As New System.Windows.Forms.Timer With {.Interval = 100}
                          AddHandler t.Tick, Sub()
                                                 Dim f As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x.Visible AndAlso x.Modal)
                                                 Dim b As Button = f?.Controls.OfType(Of Button)().OrderBy(Function(x) x.Text.Replace("&", "") <> Answer).FirstOrDefault(Function(x) x.Text.Replace("&", "") = Answer Or x.Text = "OK")
                                                 If b IsNot Nothing Then b.PerformClick()
                                             End Sub
                          t.Start()
                          P.Main.ChangeScreen(8)
                          Dim s As frmTabSetup = P.Main.MdiChildren.OfType(Of frmTabSetup)().Last(Function(x) Not x.IsDisposed)
                          ' As its Activated handler does, for the selected unit (unit 1).
                          s.ChangeUnitUpdate(0)
                          Act(s)
                          t.Stop()
                      End Sub)
        Assert.Null(P.Failed)
    End Sub

    ''' <summary>Clicks a button of the setup screen on its tab page, as an operator reaches it.</summary>
    Private Shared Sub Press(ByVal s As frmTabSetup, ByVal Page As String, ByVal Name As String)
        Find(Of TabControl)(s, "tabSetup").SelectedTab = Find(Of TabPage)(s, Page)
        Find(Of Button)(s, Name).PerformClick()
    End Sub

    ''' <summary>The names of the loops in the unit's configuration file, in slot order.</summary>
    Private Function CfgLoops() As String()
        Return File.ReadAllLines(P.Drives.Real("D:\Active\CONTROL0.CFG")).Where(Function(l) l.StartsWith("Loopname=") And l <> "Loopname=None").ToArray()
    End Function

    <Fact>
    Public Sub SaveTwiceKeepsTheLoopsAndLoadDefaultBringsBackTheUnitsDefaultFile()
        Dim def As String() = File.ReadAllLines(P.Drives.Real("C:\DORVONIA\Locked\BF510CONTROL.DEF")).Where(Function(l) l.StartsWith("Loopname=") And l <> "Loopname=None").ToArray()
        Dim ctrl As clsB310Controller = P.Bus().Controllers(0)

        ' Save and Close twice: the loops the save builds (Volume among them) are not kept again as user loops.
        OnSetup("Yes", Sub(s) Press(s, "tabController", "cmdDone"))
        Dim once As String() = CfgLoops()
        OnSetup("Yes", Sub(s) Press(s, "tabController", "cmdDone"))
        Assert.Equal(once, CfgLoops())
        Assert.Single(once, "Loopname=Volume")

        ' A changed unit (cell culture has no foam loop), then Load Default (on the Recipes tab).
        OnSetup("Yes", Sub(s)
                           Find(Of ComboBox)(s, "cmbMode").SelectedIndex = 1
                           Press(s, "tabController", "cmdDone")
                       End Sub)
        Assert.DoesNotContain("Loopname=HiFoam (Lvl2)", CfgLoops())
        OnSetup("Yes", Sub(s) Press(s, "tabRecipe", "cmdFactory"))
        Assert.Equal(def, CfgLoops())
        Assert.Equal("HiFoam (Lvl2)", ctrl.Loops(14).LpName)
        ' The unit has it too: the bus poll brings back what the unit holds.
        Thread.Sleep(3000)
        Assert.Equal(clsB310Loop.LpType.LT_LEVEL, ctrl.Loops(14).LoopType)
        Assert.Equal(clsB310Loop.LpType.LT_ANALOG, ctrl.Loops(8).LoopType)
    End Sub

    <Fact>
    Public Sub LoadDefaultThatCannotBeRead_KeepsTheMainScreenPolling()
        Dim def As String = P.Drives.Real("C:\DORVONIA\Locked\BF510CONTROL.DEF")
        Dim timer As System.Windows.Forms.Timer = CType(GetType(frmMain).GetProperty("Timer1", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(P.Main), System.Windows.Forms.Timer)
        File.Move(def, def & ".away")
        Try
            OnSetup("Yes", Sub(s) Press(s, "tabRecipe", "cmdFactory"))
            Assert.True(CBool(P.Main.Invoke(Function() timer.Enabled)), "the main screen's timer stays off")
        Finally
            File.Move(def & ".away", def)
        End Try
    End Sub

    <Fact>
    Public Sub HardwareListsShowTheUnitsModulesWhoseCountsGrowAndClear()
        Dim m As clsB310HdwModule = P.Bus().Controllers(0).HdwModules(0)
        Assert.True(B310Bench.WaitFor(Function() m.GoodCount > 2, 10), "good count " & m.GoodCount)
        Assert.Equal(0, m.ErrorCount)
        Assert.False(P.Bus().Controllers(0).HdwModules(5).Active)

        Dim rows As String() = Nothing
        Dim afterClear As Integer = -1
        OnSetup("OK", Sub(s)
                          rows = Find(Of ListBox)(s, "Unit1Modules").Items.Cast(Of Object)().Select(Function(o) CStr(o)).ToArray()
                          Assert.Empty(Find(Of ListBox)(s, "Unit2Modules").Items.Cast(Of Object)().Where(Function(o) CStr(o) <> ""))
                          Press(s, "tabHardware", "cmdReset1X")
                          afterClear = m.GoodCount
                      End Sub)
        Assert.Equal({"Outputs|OK|", "pH/DO In|OK|", "Probes|OK|", "Gas Sol.|OK|", "Analog Out|OK|"}, rows.Skip(1).Select(Function(r) r.Substring(0, r.IndexOf("|OK|") + 4)))
        Assert.InRange(afterClear, 0, 1)
        Assert.True(B310Bench.WaitFor(Function() m.GoodCount > afterClear, 5))
    End Sub

End Class
