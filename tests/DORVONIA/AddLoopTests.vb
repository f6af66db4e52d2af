Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms
Imports B310CTRL
Imports DORVONIA.RalmeVo

''' <summary>
''' Adding and removing loops as the program does it: the main window started against the B310 stand-in on the
''' seeded drives (SetupScreenTests.Program), the serial test with the ASCII probe stand-in on EdgePort port COM24;
''' the Summary's empty row opens the add-loop dialog (Formcolor.AddLoop), whose lists are set and whose buttons are
''' clicked from a timer on the UI thread; the Pumps screen as ChangeScreen(4) opens it.
''' </summary>
<Collection("B310 stand-in")>
Public Class AddLoopTests
    Implements IClassFixture(Of SetupScreenTests.Program)

    Private Shared Function Globals(ByVal Name As String) As Object
        Return GetType(frmMain).Assembly.GetType("DORVONIA.RalmeVo.Globals").GetField(Name).GetValue(Nothing)
    End Function

    ''' <summary>Leaves the current screen (Globals.CurrentScreen = -1), so that ChangeScreen(0) opens the Summary again.</summary>
    Private Shared Sub SetCurrentScreen()
        GetType(frmMain).Assembly.GetType("DORVONIA.RalmeVo.Globals").GetField("CurrentScreen").SetValue(Nothing, -1)
    End Sub

    Private Shared Function Loops() As clsB310Loop(,)
        Return CType(Globals("goLoops"), clsB310Loop(,))
    End Function

    ''' <summary>
    ''' Runs Act on the UI thread; each modal dialog it opens is handed once to Answer (the add-loop dialog) or, for a
    ''' message box, answered with Yes, else OK.
    ''' </summary>
    Private Shared Sub Answering(ByVal Answer As Action(Of Form), ByVal Act As Action)
        Dim answered As New HashSet(Of Form)
        Dim t As New System.Windows.Forms.Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               Dim f As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x.Visible AndAlso x.Modal AndAlso Not answered.Contains(x))
                               If f Is Nothing Then Exit Sub
                               answered.Add(f)
                               If TypeOf f Is frmAddLoop Then
                                   ' after this tick, which would not come again while a message box of the dialog is up
                                   f.BeginInvoke(Answer, f)
                               ElseIf Not Button(f, "Yes") Then
                                   Button(f, "OK")
                               End If
                           End Sub
        t.Start()
        Act()
        t.Stop()
    End Sub

    Private ReadOnly P As SetupScreenTests.Program

    Public Sub New(ByVal Fixture As SetupScreenTests.Program)
        P = Fixture
    End Sub

    ''' <summary>
    ''' Opens the add-loop dialog from the Summary's empty row, lets Fill set it and clicks OK; returns the slot the
    ''' dialog worked on. The main window must take clicks again afterwards.
    ''' </summary>
    Private Function AddLoop(ByVal Fill As Action(Of Form)) As Integer
        Dim slot As Integer = -1
        P.Main.Invoke(Sub() Answering(Sub(f)
                                          slot = CType(f, frmAddLoop).LoopNum
                                          Find(Of TextBox)(f, "txtLpName").Text = "New" & slot
                                          Fill(f)
                                          Find(Of Button)(f, "cmdAdd").PerformClick()
                                          If f.Visible Then f.Close() ' OK refused the settings
                                      End Sub,
                                      Sub()
                                          ' as the row's click (LoopButtonClick) does
                                          SetCurrentScreen()
                                          GetType(Formcolor).GetMethod("AddLoop", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Application.OpenForms.OfType(Of Formcolor)().First(), Nothing)
                                      End Sub))
        Assert.Null(P.Failed)
        Assert.True(CBool(P.Main.Invoke(Function() P.Main.Enabled AndAlso Not Application.OpenForms.OfType(Of frmProgress)().Any(Function(x) x.Visible))), "the main window stays disabled or a progress window stays up")
        Return slot
    End Function

    ''' <summary>Opens the dialog on a loop, as the Pumps screen's Settings does, and clicks Remove (Yes).</summary>
    Private Sub RemoveLoop(ByVal Slot As Integer)
        P.Main.Invoke(Sub() Answering(Sub(f) Find(Of Button)(f, "cmdRemove").PerformClick(),
                                      Sub()
                                          SetCurrentScreen()
                                          Dim dlg As New frmAddLoop With {.Visible = False, .Unit = 0, .LoopNum = Slot}
                                          dlg.ShowDialog()
                                      End Sub))
        Assert.False(Loops()(0, Slot).Active)
        Assert.True(CBool(P.Main.Invoke(Function() P.Main.Enabled)), "the main window stays disabled after Remove")
    End Sub

    Private Function ControlFile() As String
        Return File.ReadAllText(P.Drives.Real("D:\Active\CONTROL0.CFG"))
    End Function

    <Fact>
    Public Sub AnAnalogLoopOnInput2AndOutput4IsAddedSavedAndRemoved()
        Dim slot As Integer = AddLoop(Sub(f)
                                          Find(Of RadioButton)(f, "optAnalog").Checked = True
                                          Find(Of ListBox)(f, "lstInp").SelectedItem = "Input Ch 2"
                                          Find(Of ListBox)(f, "lstOut").SelectedItem = "Output Ch 4"
                                      End Sub)
        Dim lp As clsB310Loop = Loops()(0, slot)
        Assert.True(lp.Active)
        Assert.Equal(clsB310Loop.LpType.LT_ANALOG, lp.LoopType)
        Assert.Equal(clsB310Loop.InType.IsUserAnalog, lp.InputType)
        Assert.Equal(1, lp.InputDevice)
        Assert.Equal(clsB310Loop.OutType.VS05, lp.OutputTypeA)
        Assert.Equal(4, lp.OutputADevice) ' the lists leave out device 3
        Assert.Contains("Loopname=New" & slot & vbCrLf, ControlFile())

        ' A second loop takes the next slot, past the BF510's sixteen; the start's read of the unit file (run for all
        ' 32 slots) loads it back.
        Dim slot2 As Integer = AddLoop(Sub(f)
                                           Find(Of RadioButton)(f, "optAnalog").Checked = True
                                           Find(Of ListBox)(f, "lstInp").SelectedItem = "Input Ch 3"
                                           Find(Of ListBox)(f, "lstOut").SelectedItem = "Output Ch 5"
                                       End Sub)
        Assert.True(slot2 > 15, "slot " & slot2)
        Dim lp2 As clsB310Loop = Loops()(0, slot2)
        lp2.LoopType = clsB310Loop.LpType.LT_NONE
        Dim module1 As Type = GetType(frmMain).Assembly.GetType("DORVONIA.RalmeVo.Module1")
        P.Main.Invoke(Sub() module1.GetMethod("SendFileDBtoDLL").Invoke(Nothing, New Object() {0, slot2}))
        Assert.Equal(clsB310Loop.LpType.LT_ANALOG, lp2.LoopType)
        RemoveLoop(slot2)
        RemoveLoop(slot)
    End Sub

    <Fact>
    Public Sub AnAddedVariableSpeedPumpIsOnThePumpsScreenRunsAndOpensItsSettings()
        Dim slot As Integer = AddLoop(Sub(f)
                                          Find(Of RadioButton)(f, "optVSPump").Checked = True
                                          Find(Of ListBox)(f, "lstOut").SelectedItem = "Output Ch 3"
                                      End Sub)
        Try
            ' The Pumps screen (ChangeScreen(4)) shows three pumps a page, the BF510's Pump1 to Pump3 first; Next
            ' moves on by one.
            Dim pumps As Form = CType(P.Main.Invoke(Function()
                                                        SetCurrentScreen()
                                                        P.Main.ChangeScreen(4)
                                                        Dim s As Form = Application.OpenForms.OfType(Of frmPump)().First()
                                                        Find(Of Button)(s, "cmdNext").PerformClick()
                                                        Return s
                                                    End Function), Form)
            Assert.Equal("New" & slot, CStr(P.Main.Invoke(Function() Find(Of Label)(pumps, "lblLoop3").Text)))
            ' On runs it in manual: the loop's ControlMode register (loop block 256 + 64 * slot, + 6) is sent 2.
            P.Main.Invoke(Sub() Find(Of Button)(pumps, "cmdManual3").PerformClick())
            Assert.True(B310Bench.WaitFor(Function() P.Bench.SimOutput().Contains("unit 0 reg " & (256 + 64 * slot + 6) & " = 2"), 10))
            ' Its Settings open the add-loop dialog on the pump option with its output chosen.
            Dim chosen As String = Nothing
            P.Main.Invoke(Sub() Answering(Sub(f)
                                              If Find(Of RadioButton)(f, "optVSPump").Checked Then chosen = CStr(Find(Of ListBox)(f, "lstOut").SelectedItem)
                                              f.Close()
                                          End Sub,
                                          Sub() Find(Of Button)(pumps, "cmdRmv3").PerformClick()))
            Assert.Equal("Output Ch 3", chosen)
            RemoveLoop(slot)
        Finally
            P.Main.Invoke(Sub()
                              SetCurrentScreen()
                              P.Main.ChangeScreen(0)
                          End Sub)
        End Try
    End Sub

    ''' <summary>Starts the ASCII probe stand-in (reading 7.25) on COM24 in the program's folder.</summary>
    Private Function StartProbe(<CallerFilePath> Optional ByVal Here As String = "") As List(Of Process)
        Dim com As String = Path.Combine(P.Bench.Folder, "COM24"), sim As String = Path.Combine(P.Bench.Folder, "SIM24")
        Dim procs As New List(Of Process) From {Process.Start(New ProcessStartInfo("socat", "pty,raw,echo=0,link=" & com & " pty,raw,echo=0,link=" & sim) With {.UseShellExecute = False})}
        Assert.True(B310Bench.WaitFor(Function() File.Exists(sim), 10))
        Dim exe As String = Directory.GetFiles(Path.GetFullPath(Path.Combine(Path.GetDirectoryName(Here), "..", "..", "stubs", "B310Sim")), "B310Sim.exe", SearchOption.AllDirectories)(0)
        procs.Add(Process.Start(New ProcessStartInfo("sh", "-c ""exec mono '" & exe & "' probe " & sim & " ascii value=7.25 >/dev/null""") With {.UseShellExecute = False}))
        Return procs
    End Function

    <Fact>
    Public Sub ASerialInputLoopReadsItsProbeAndIsReadBackAtStart()
        Dim probe As List(Of Process) = StartProbe()
        Try
            Dim slot As Integer = AddLoop(Sub(f)
                                              Find(Of RadioButton)(f, "optRS232In").Checked = True
                                              Dim drivers As ListBox = Find(Of ListBox)(f, "lstInp")
                                              drivers.SelectedIndex = drivers.Items.IndexOf("ASCII Probe")
                                              Find(Of ListBox)(f, "lstOut").SelectedItem = "PV"
                                              Find(Of ComboBox)(f, "cmbPort").SelectedItem = "Port 1"
                                          End Sub)
            Dim lp As clsB310Loop = Loops()(0, slot)
            Assert.Equal(clsB310Loop.LpType.LT_SERIAL, lp.LoopType)
            Assert.True(B310Bench.WaitFor(Function() Math.Abs(lp.CurrValue - 7.25) < 0.1, 20), "PV " & lp.CurrValue)
            Assert.False(lp.SerialDriverStatus)

            ' The start's read of the unit file (SendFileDBtoDLL) makes it a serial loop on its probe again.
            lp.LoopType = clsB310Loop.LpType.LT_NONE
            lp.SerialConfigFile = ""
            Dim module1 As Type = GetType(frmMain).Assembly.GetType("DORVONIA.RalmeVo.Module1")
            P.Main.Invoke(Sub() module1.GetMethod("SendFileDBtoDLL").Invoke(Nothing, New Object() {0, slot}))
            Assert.Equal(clsB310Loop.LpType.LT_SERIAL, lp.LoopType)
            Assert.True(B310Bench.WaitFor(Function() Math.Abs(lp.CurrValue - 7.25) < 0.1, 20), "PV after the read " & lp.CurrValue)
            RemoveLoop(slot)
        Finally
            For Each pr As Process In probe
                If Not pr.HasExited Then pr.Kill()
            Next
        End Try
    End Sub

    <Fact>
    Public Sub ASerialLoopOpensInTheDialogWhenNoSerialPortIsFound()
        ' No probe runs, so the dialog's scan finds no EdgePort port and its port list stays empty.
        Dim slot As Integer = Enumerable.Range(16, 16).First(Function(i) Loops()(0, i).LoopType = clsB310Loop.LpType.LT_NONE)
        Dim lp As clsB310Loop = Loops()(0, slot)
        lp.LoopType = clsB310Loop.LpType.LT_SERIAL
        Try
            Dim portShown As Boolean
            P.Main.Invoke(Sub() Answering(Sub(f)
                                              portShown = Find(Of ComboBox)(f, "cmbPort").Visible
                                              f.Close()
                                          End Sub,
                                          Sub()
                                              Dim dlg As New frmAddLoop With {.Visible = False, .Unit = 0, .LoopNum = slot}
                                              dlg.ShowDialog()
                                          End Sub))
            Assert.True(portShown, "the dialog stopped setting up the serial loop")
        Finally
            lp.LoopType = clsB310Loop.LpType.LT_NONE
        End Try
    End Sub

End Class
