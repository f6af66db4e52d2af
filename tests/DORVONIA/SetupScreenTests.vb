Imports System.Runtime.CompilerServices
Imports System.Threading
Imports System.Windows.Forms
Imports B310CTRL
Imports DORVONIA.RalmeVo

''' <summary>
''' The setup screen's buttons as the program joins them: the main window started against the B310
''' stand-in on the seeded drives, its setup screen (screen 8) open, buttons clicked on its UI thread.
''' Dialogs the buttons open (the file screen, message boxes) are answered from a timer on that thread.
''' </summary>
<Collection("B310 stand-in")>
Public Class SetupScreenTests
    Implements IClassFixture(Of SetupScreenTests.Program)

    Public Class Program
        Implements IDisposable
        Public ReadOnly Drives As New WinDrives()
        Public ReadOnly Bench As B310Bench
        Public Main As frmMain
        Public Setup As frmTabSetup
        ''' <summary>What the UI thread threw (Windows Forms would otherwise end the program on it).</summary>
        Public Failed As Exception

        Public Sub New()
            Me.New(1)
        End Sub

        ''' <summary>The main window of a system of Units units.</summary>
        Protected Sub New(ByVal Units As Integer)
            Seed(Drives.Root)
            Bench = New B310Bench(Units, 2)
            Dim ready As New ManualResetEvent(False)
            Dim ui As New Thread(Sub()
                                     Environment.CurrentDirectory = Bench.Folder
                                     AddHandler Application.ThreadException, Sub(o, e) Failed = e.Exception
                                     Try
                                         ' A first start tells of the settings it makes from the defaults (OK).
                                         Answering(Nothing,
                                                   Sub()
                                                       Main = New frmMain()
                                                       Main.Show()
                                                       ' The setup screen as ChangeScreen(8) opens it.
                                                       Setup = New frmTabSetup With {.MdiParent = Main, .Visible = False}
                                                       Setup.Show()
                                                   End Sub)
                                     Catch ex As Exception
                                         Failed = ex
                                     End Try
                                     ready.Set()
                                     Application.Run()
                                 End Sub)
            ui.SetApartmentState(ApartmentState.STA)
            ui.IsBackground = True
            ui.Start()
            Assert.True(ready.WaitOne(120000), "the main window did not start")
            Assert.Null(Failed)
        End Sub

        Private Shared Sub Seed(ByVal Root As String, <CallerFilePath> Optional ByVal Here As String = "")
            Process.Start("sh", """" & Path.GetFullPath(Path.Combine(Path.GetDirectoryName(Here), "..", "..", "stubs", "seed-drives.sh")) & """ """ & Root & """").WaitForExit()
        End Sub

        ''' <summary>The program's control bus (Globals.objControlBus).</summary>
        Public Function Bus() As clsB310ControlBus
            Return CType(GetType(frmMain).Assembly.GetType("DORVONIA.RalmeVo.Globals").GetField("objControlBus").GetValue(Nothing), clsB310ControlBus)
        End Function

        ''' <summary>The main window stays open: its Closing ends the process.</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Bus()?.Dispose()
            Bench.Dispose()
            Drives.Dispose()
        End Sub
    End Class

    ''' <summary>
    ''' Runs Act on the UI thread and answers the topmost modal dialog it opens, once each: a message box with an
    ''' OK button with OK, the file screen and other questions with Answer.
    ''' </summary>
    Private Shared Sub Answering(ByVal Answer As Action(Of Form), ByVal Act As Action)
        Dim answered As New HashSet(Of Form)
        Dim t As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               Dim f As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x.Visible AndAlso x.Modal)
                               If f IsNot Nothing AndAlso answered.Add(f) AndAlso (TypeOf f Is frmFile OrElse Not Button(f, "OK")) Then Answer?.Invoke(f)
                           End Sub
        t.Start()
        Act()
        t.Stop()
    End Sub

    Private ReadOnly P As Program

    Public Sub New(ByVal Fixture As Program)
        P = Fixture
    End Sub

    Private Shared Function Find(ByVal Parent As Control, ByVal Name As String) As Control
        Return Parent.Controls.Find(Name, True).First()
    End Function

    ''' <summary>
    ''' Selects the tab page holding the button, clicks it and answers each dialog it opens.
    ''' </summary>
    Private Sub Click(ByVal Page As String, ByVal Button As String, ByVal Answer As Action(Of Form))
        P.Main.Invoke(Sub() Answering(Answer, Sub()
                                                  CType(Find(P.Setup, "tabSetup"), TabControl).SelectedTab = CType(Find(P.Setup, Page), TabPage)
                                                  CType(Find(P.Setup, Button), Button).PerformClick()
                                              End Sub))
        Assert.Null(P.Failed)
    End Sub

    Private Function Text(ByVal Name As String) As String
        Return CStr(P.Main.Invoke(Function() Find(P.Setup, Name).Text))
    End Function

    <Fact>
    Public Sub SaveThenLoadRoundTripsTheUnitAndDeleteRemovesTheFile()
        Dim name As String = Text("txtUnitName")
        Dim saved As String = P.Drives.Real("D:\RECIPES\unit1.rp3")

        Click("tabRecipe", "cmdSave", Sub(f)
                                          Find(f, "txtFilename").Text = "unit1"
                                          CType(Find(f, "cmdOK"), Button).PerformClick()
                                          CType(Find(f, "cmdCancel"), Button).PerformClick()
                                      End Sub)
        Assert.Contains("UnitName=" & name & vbCrLf, File.ReadAllText(saved))
        Assert.Contains("[Loop32]", File.ReadAllText(saved))

        File.WriteAllText(saved, File.ReadAllText(saved).Replace("UnitName=" & name & vbCrLf, "UnitName=Alpha" & vbCrLf))
        Click("tabRecipe", "cmdLoad", Sub(f)
                                          CType(Find(f, "lstFilename"), ListBox).SelectedItem = "unit1.rp3"
                                          CType(Find(f, "cmdOK"), Button).PerformClick()
                                          CType(Find(f, "cmdCancel"), Button).PerformClick()
                                      End Sub)
        Assert.Equal("Alpha", Text("txtUnitName"))
        Assert.Equal("unit1.rp3", Text("lblRecipeFile"))

        Click("tabRecipe", "cmdDelete", Sub(f) Button(f, "Yes"))
        Assert.False(File.Exists(saved))
    End Sub

    <Fact>
    Public Sub ScanMakesTheBusProbeAgain()
        Dim bus As clsB310ControlBus = P.Bus()
        bus.PauseBusCommThread = True
        Assert.True(SpinWait.SpinUntil(Function() Not bus.CommThreadStatus, 5000))
        bus.ScanFlag = False

        Click("tabHardware", "cmdScanX", Nothing)
        Assert.True(bus.ScanFlag)

        bus.PauseBusCommThread = False
        Assert.True(SpinWait.SpinUntil(Function() Not bus.ScanFlag, 5000), "the bus did not take the rescan")
    End Sub

    <Fact>
    Public Sub TheUpdateListHoldsTheUpdateFoldersOfTheUsbDrive_NotFilesNamedSo()
        P.Drives.Put("E:\UPDATE_V2\DRIVE_C\DORVONIA\NEW.TXT", "new")
        P.Drives.Put("E:\UPDATE_NOTES.TXT", "notes")
        Try
            Click("tabRegional", "cmdRefresh", Nothing)
            Assert.Equal({"E:\UPDATE_V2"}, CType(P.Main.Invoke(Function() CType(Find(P.Setup, "lstUpdateFiles"), ListBox).Items.Cast(Of String)().ToArray()), String()))
        Finally
            Directory.Delete(P.Drives.Real("E:\"), True)
        End Try
    End Sub

    <Fact>
    Public Sub AnUpdateThatCannotBeCopied_LeavesTheBusRunningAndNoWaitScreen()
        P.Drives.Put("E:\UPDATE_V9\DRIVE_C\DORVONIA\NEW.TXT", "new")
        ' A file named DRIVE_C stands in D:\UPDATE where the update's folder DRIVE_C is to be made: the copy fails.
        P.Drives.Put("D:\UPDATE\DRIVE_C")
        Try
            Click("tabRegional", "cmdRefresh", Nothing)
            P.Main.Invoke(Sub() CType(Find(P.Setup, "lstUpdateFiles"), ListBox).SelectedItem = "E:\UPDATE_V9")
            Click("tabRegional", "cmdUpdate", Sub(f) Button(f, "Yes"))

            Assert.False(CBool(P.Main.Invoke(Function() Application.OpenForms.OfType(Of frmProgress)().Any())), "the wait screen stays")
            Dim bus As clsB310ControlBus = P.Bus()
            Assert.False(bus.PauseBusCommThread)
            Assert.True(SpinWait.SpinUntil(Function() bus.CommThreadStatus, 5000), "the bus stopped")
            Assert.False(Directory.Exists(P.Drives.Real("D:\UPDATE")), "the half-copied update is left to be installed")
        Finally
            Directory.Delete(P.Drives.Real("E:\"), True)
            If Directory.Exists(P.Drives.Real("D:\UPDATE")) Then Directory.Delete(P.Drives.Real("D:\UPDATE"), True)
        End Try
    End Sub

End Class
