Imports System.Runtime.CompilerServices
Imports System.Windows.Forms
Imports B310CTRL
Imports DORVONIA.RalmeVo

''' <summary>
''' The trend screen's trace setup: frmTrend's loop buttons open frmTrendSetup modally, its OK saves the trace in
''' D:\Active\CONTROL0.CFG (ChangeTrendSettings), and the start reads it back with the unit's other loop settings
''' (SendFileDBtoDLL, for each loop, after frmMain made a new data logger). Unit 0 and its loops are those of
''' ConfigFileTests.Program, on the B310 stand-in. Also the other modal dialogs that must give their owner back
''' when they end, or act once shown, under Mono as on Windows.
''' </summary>
<Collection("B310 stand-in")>
Public Class TrendAndDialogTests
    Implements IClassFixture(Of ConfigFileTests.Program)

    Private Shared ReadOnly Globals As Type = GetType(frmMain).Assembly.GetType("DORVONIA.RalmeVo.Globals")
    Private Shared ReadOnly Module1 As Type = GetType(frmMain).Assembly.GetType("DORVONIA.RalmeVo.Module1")

    Private ReadOnly UnitFile As String

    ''' <summary>The screens take their texts from RM, which frmMain.New makes from the seeded C:\DORVONIA\BF310Eng.resources.</summary>
    Public Sub New(ByVal Fixture As ConfigFileTests.Program)
        UnitFile = Fixture.Drives.Real("D:\Active\CONTROL0.CFG")
        Process.Start("sh", SeedScript() & " """ & Fixture.Drives.Root & """").WaitForExit()
        Globals.GetField("RM").SetValue(Nothing, New clsResMgr With {.Language = clsResMgr.Lang.English})
    End Sub

    Private Shared Function SeedScript(<CallerFilePath> Optional ByVal Here As String = "") As String
        Return """" & Path.Combine(Path.GetDirectoryName(Here), "..", "..", "stubs", "seed-drives.sh") & """"
    End Function

    Private Shared Property Logger As clsDataLogger
        Get
            Return CType(Globals.GetField("gobjLogger").GetValue(Nothing), clsDataLogger)
        End Get
        Set(ByVal Value As clsDataLogger)
            Globals.GetField("gobjLogger").SetValue(Nothing, Value)
        End Set
    End Property

    ''' <summary>A start: frmMain's new data logger (the last one goes, as with the program), then each loop read from the unit file.</summary>
    Private Shared Sub Start()
        Logger?.Dispose()
        Logger = New clsDataLogger(CType(Globals.GetField("goLoops").GetValue(Nothing), clsB310Loop(,)))
        For i As Integer = 0 To 31
            Module1.GetMethod("SendFileDBtoDLL").Invoke(Nothing, {0, i})
        Next
    End Sub

    ''' <summary>
    ''' Opens unit 0's trend screen as ChangeScreen(3) does and clicks the setup button of trace Position;
    ''' Answer works the setup dialog from a timer inside its modal loop. Returns whether the trend screen takes
    ''' input again once the dialog has ended (Mono leaves it disabled after a modal dialog that only hides).
    ''' </summary>
    Private Shared Function SetUpTrace(ByVal Position As Integer, ByVal Answer As Action(Of Form)) As Boolean
        Using trend As New frmTrend With {.UnitNumber = 0, .Logger = Logger}, t As New Timer With {.Interval = 200}
            AddHandler t.Tick, Sub()
                                   Dim f As Form = Application.OpenForms.OfType(Of frmTrendSetup)().FirstOrDefault(Function(x) x.Visible)
                                   If f Is Nothing Then Exit Sub
                                   t.Stop()
                                   Answer(f)
                               End Sub
            trend.Show()
            t.Start()
            Find(Of Button)(trend, "cmdLP" & Position).PerformClick()
            Return trend.Enabled
        End Using
    End Function

    <Fact>
    Public Sub TraceSetUpWithOK_LeavesTheScreenUsableAndIsThereAgainAfterARestart()
        Start()

        Assert.True(SetUpTrace(4, Sub(f)
                                       Find(Of ListBox)(f, "lstLoops").SelectedItem = "Pump1"
                                       Find(Of Button)(f, "cmdCol3").PerformClick()
                                       Find(Of TextBox)(f, "txtMax").Text = "55.5"
                                       Find(Of TextBox)(f, "txtMin").Text = "12.5"
                                       Find(Of Button)(f, "cmdSmpUp").PerformClick()
                                       Find(Of Button)(f, "cmdOK").PerformClick()
                                   End Sub))
        Start()

        With Logger.TrendSettings
            Assert.Equal(2, .SelectedLoopNumber(0, 4))
            Assert.Equal(Drawing.Color.Magenta, .DisplayColor(0, 4))
            Assert.Equal(55.5!, .DisplayHigh(0, 4))
            Assert.Equal(12.5!, .DisplayLow(0, 4))
            Assert.Equal(60, .SampleRate(0, 4))
        End With
        Assert.Equal(60, Logger.GetLogInterval(0, 2))
    End Sub

    <Fact>
    Public Sub Cancel_LeavesTheScreenUsableAndKeepsTheTrace()
        Start()
        Dim before As String = File.ReadAllText(UnitFile)

        Assert.True(SetUpTrace(1, Sub(f)
                                       Find(Of ListBox)(f, "lstLoops").SelectedItem = "Pump2"
                                       Find(Of Button)(f, "cmdCancel").PerformClick()
                                   End Sub))

        Assert.Equal(1, Logger.TrendSettings.SelectedLoopNumber(0, 1))
        Assert.Equal(before, File.ReadAllText(UnitFile))
    End Sub

    ''' <summary>Picking a loop after one whose setpoint low lies above the new loop's high (Agit 50..1200, then pH-1 2..12).</summary>
    <Fact>
    Public Sub PickingAnotherLoop_ShowsThatLoopsSetpointLimits()
        Start()
        Dim shown As Double() = Nothing

        Assert.True(SetUpTrace(6, Sub(f)
                                       Find(Of ListBox)(f, "lstLoops").SelectedItem = "Agit"
                                       Find(Of ListBox)(f, "lstLoops").SelectedItem = "pH-1"
                                       shown = {Val(Find(Of TextBox)(f, "txtMax").Text), Val(Find(Of TextBox)(f, "txtMin").Text)}
                                       Find(Of Button)(f, "cmdCancel").PerformClick()
                                   End Sub))

        Assert.Equal({12.0, 2.0}, shown)
    End Sub

    ''' <summary>A loop's sample interval made shorter (15 s to 5 s): the newest logged sample stays the newest.</summary>
    <Fact>
    Public Sub AShorterSampleInterval_KeepsTheNewestSample()
        Start()
        CType(GetType(clsDataLogger).GetField("mDLogTmr", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Logger), Threading.Timer).Change(-1, -1)
        Dim tick As Reflection.MethodInfo = GetType(clsDataLogger).GetMethod("DataLogTmrElapsed", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Logger.SetLogInterval(0, 1, 15)
        For i As Integer = 1 To 3
            tick.Invoke(Logger, {Nothing})
        Next
        Dim newest As String = Logger.GetLoggerData(0, 1, 15)

        Logger.SetLogInterval(0, 1, 5)

        Assert.NotEqual("No Data", newest)
        Assert.Equal(newest, Logger.GetLoggerData(0, 1, 5))
    End Sub

    ''' <summary>A read of a loop saved without a position (TrendPosition=255) frees the position it held.</summary>
    <Fact>
    Public Sub ReadOfALoopWithoutPosition_FreesThePositionItHeld()
        Start()
        Logger.TrendSettings.SelectedLoopNumber(0, 5) = 3

        Module1.GetMethod("SendFileDBtoDLL").Invoke(Nothing, {0, 3})

        Assert.Equal(-1, Logger.TrendSettings.SelectedLoopNumber(0, 5))
    End Sub

    ''' <summary>The file screen as the setup screen's Load opens it: its OK button reads Load once shown.</summary>
    <Fact>
    Public Sub FileScreenForLoad_ShowsLoadOnItsOKButton()
        Dim caption As String = Nothing
        Using f As New frmFile, t As New Timer With {.Interval = 200}
            AddHandler t.Tick, Sub()
                                   t.Stop()
                                   caption = Find(Of Button)(f, "cmdOK").Text
                                   Find(Of Button)(f, "cmdCancel").PerformClick()
                               End Sub
            f.Visible = False
            f.DirectoryName = "D:\Active\"
            f.Mode = frmFile.MODE_LOAD
            f.FillTextbox(New TextBox)
            t.Start()
            f.ShowDialog()
        End Using
        Assert.Equal("Load", caption)
    End Sub

    ''' <summary>frmMain's Setup button on a locked unit: the lock information, answered with OK.</summary>
    <Fact>
    Public Sub LockInfoOK_LeavesTheMainWindowUsable()
        Using main As New Form, f As New DORVONIA.frmLockInfo, t As New Timer With {.Interval = 200}
            main.Show()
            AddHandler t.Tick, Sub()
                                   t.Stop()
                                   Find(Of Button)(f, "btnOK").PerformClick()
                               End Sub
            f.SetLabel("AFS")
            t.Start()
            f.ShowDialog()
            Assert.True(main.Enabled)
        End Using
    End Sub

End Class
