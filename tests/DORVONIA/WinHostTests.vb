Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms
Imports DORVONIA.RalmeVo

''' <summary>
''' The jobs that go through the Windows host's stand-ins (stubs/): a USB drive (a drive folder E under WINDRIVES,
''' in the drive list), the programs the code starts, WMI, on drives seeded from the shipped data. The main window's
''' jobs run in a process of their own (tests/Child runs the job's Sub below): the update ends its program, and a
''' main window ends its process when it closes. The test then reads what the job left on the drives and what the
''' process wrote (its dialogs on stdout, the stand-ins' lines on stderr).
''' </summary>
<Collection("B310 stand-in")>
Public Class WinHostTests

    <Fact>
    Public Sub UsbUpdate_IsListedCopiedToDAndFennerioStarts()
        Using d As New WinDrives(), bench As New B310Bench()
            Seed(d.Root)
            d.Put("E:\UPDATE_V2\DRIVE_C\DORVONIA\new.txt", "c")
            d.Put("E:\UPDATE_V2\DRIVE_D\Active\new.txt", "d")
            ' The updater that the update starts, as the stand-in that says it was started (FenneRio's own tests
            ' install an update).
            File.Copy(Stubs("winprog.sh"), d.Real("C:\DORVONIA\FENNERIO.EXE"), True)

            Dim out As String = RunJob("UpdateJob", bench)

            Assert.Contains("listed: E:\UPDATE_V2" & vbLf, out)
            Assert.Equal("c", File.ReadAllText(d.Real("D:\UPDATE\DRIVE_C\DORVONIA\new.txt")))
            Assert.Equal("d", File.ReadAllText(d.Real("D:\UPDATE\DRIVE_D\Active\new.txt")))
            Assert.Contains("started D:\FENNERIO.EXE", out)
        End Using
    End Sub

    <Fact>
    Public Sub UsbBackup_CopiesRecipesAndSettings_MaintenanceStillNeedsItsKey()
        Using d As New WinDrives(), bench As New B310Bench()
            Seed(d.Root)
            d.Put("D:\RECIPES\unit1.rp3", "recipe")
            Directory.CreateDirectory(d.Real("E:\"))

            Dim out As String = RunJob("BackupJob", bench)

            Assert.Equal("recipe", File.ReadAllText(d.Real("E:\RECIPES\unit1.rp3")))
            Assert.Equal(File.ReadAllText(d.Real("D:\Active\DORVONIA.CFG")), File.ReadAllText(d.Real("E:\ACTIVECFG\DORVONIA.CFG")))
            Assert.DoesNotContain("Insert the USB backup device", out)
            Assert.Contains("dialog: Maintenance Mode: A USB Maintenance key is required", out)
            Assert.False(File.Exists(d.Real("E:\MaintFolder\MaintKey.lic")))
        End Using
    End Sub

    <Fact>
    Public Sub TrendExport_WritesItsFileToTheUsbDriveThatTheFileScreenLists()
        Using d As New WinDrives(), bench As New B310Bench()
            Dim out As String = RunWithUsb(d, "TrendExportJob", bench)

            Assert.StartsWith("BF510 Trend Data Export", File.ReadAllText(d.Real("E:\run1.xls")))
            Assert.Contains("drives: E:\" & vbLf, out)
            Assert.Contains("files: run1.xls" & vbLf, out)
        End Using
    End Sub

    ''' <summary>A new panel (no recipe saved yet): the backup still writes both folders and its window goes.</summary>
    <Fact>
    Public Sub UsbBackup_OnANewPanel_WritesRecipesAndSettingsAndClosesItsWindow()
        Using d As New WinDrives(), bench As New B310Bench()
            Dim out As String = RunWithUsb(d, "BackupJob", bench)
            Assert.True(Directory.Exists(d.Real("E:\RECIPES")) And File.Exists(d.Real("E:\ACTIVECFG\DORVONIA.CFG")))
            ' the windows still open after the backup
            Dim windows As String = out.Split({vbLf}, StringSplitOptions.None).Single(Function(l) l.StartsWith("windows: "))
            Assert.DoesNotContain("Saving Backup Files", windows)
        End Using
    End Sub

    ''' <summary>A backup that cannot be copied (the panel's recipe folder is gone): the operator is told why and its window goes.</summary>
    <Fact>
    Public Sub UsbBackup_ThatCannotBeCopied_SaysWhyAndClosesItsWindow()
        Using d As New WinDrives(), bench As New B310Bench()
            Seed(d.Root)
            Directory.Delete(d.Real("D:\RECIPES"), True)
            Directory.CreateDirectory(d.Real("E:\"))
            Dim out As String = RunJob("BackupJob", bench)
            Assert.Contains("dialog: System Backup: ", out)
            Assert.DoesNotContain("Saving Backup Files", out.Split({vbLf}, StringSplitOptions.None).Single(Function(l) l.StartsWith("windows: ")))
        End Using
    End Sub

    ''' <summary>
    ''' A first boot (no D:\ACTIVE\TSCalDone.txt): the loader's prompt shows its texts in the program's language, a
    ''' touch starts the calibration tool (through the WMI stand-in's USB device list: no TouchKit here, so ELO's),
    ''' and the done flag is written.
    ''' </summary>
    <Fact>
    Public Sub FirstBoot_TouchPromptThenCalibrationToolThenDoneFlag()
        Using d As New WinDrives()
            Seed(d.Root)
            File.Delete(d.Real("D:\Active\TSCalDone.txt"))
            Dim tool As String = d.Real("C:\Program Files\EloTouchSystems\EloVa.exe")
            File.WriteAllText(tool, "#!/bin/sh" & vbLf & "echo ""$@"" > ""$WINDRIVES/D/elova.ran""" & vbLf)
            Dim prompt As String = Nothing
            Dim res As Object = Nothing

            Answering(Sub(f)
                          prompt = Find(f, "Label1").Text
                          GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Find(f, "Label1"), {EventArgs.Empty})
                      End Sub,
                      Sub() res = GetType(frmMain).Assembly.GetType("DalneNex.Startup").GetMethod("CheckTSCalibration").Invoke(Nothing, Nothing))

            Assert.Equal("The touch screen needs calibrating.", prompt)
            Assert.True(File.Exists(d.Real("D:\elova.ran")))
            Assert.Equal(1, CInt(res))
            Assert.True(File.Exists(d.Real("D:\ACTIVE\TSCalDone.txt")))
        End Using
    End Sub

    ' ---- the jobs, each run by tests/Child in a process of its own (BENCH: the B310 bench's folder) ----

    Public Shared Sub UpdateJob()
        Dim setup As frmTabSetup = Start(Of frmTabSetup)(8)
        Answering(Nothing, Sub() Click(setup, "tabRegional", "cmdRefresh"))
        Dim lst As ListBox = CType(Find(setup, "lstUpdateFiles"), ListBox)
        Console.WriteLine("listed: " & String.Join(",", lst.Items.Cast(Of Object)()))
        lst.SelectedItem = "E:\UPDATE_V2"
        Answering(Nothing, Sub() Click(setup, "tabRegional", "cmdUpdate"))
    End Sub

    Public Shared Sub BackupJob()
        Dim setup As frmTabSetup = Start(Of frmTabSetup)(8)
        Answering(Nothing, Sub()
                               Click(setup, "tabRegional", "cmdBkup")
                               CType(Find(setup, "chkConfig"), CheckBox).Checked = True
                               Click(setup, "tabRegional", "cmdBkSav")
                               Click(setup, "tabRegional", "cmdMaint")
                           End Sub)
        Console.WriteLine("windows: " & String.Join(",", Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible).Select(Function(f) f.Text)))
    End Sub

    Public Shared Sub TrendExportJob()
        Dim trend As frmTrend = Start(Of frmTrend)(3)
        Answering(Sub(f)
                      CType(Find(f, "lstDrives"), ListBox).SelectedItem = "E:\"
                      Find(f, "txtFilename").Text = "run1"
                      CType(Find(f, "cmdOK"), Button).PerformClick()
                  End Sub, Sub() CType(Find(trend, "cmdExport"), Button).PerformClick())
        Answering(Sub(f)
                      Dim drives As ListBox = CType(Find(f, "lstDrives"), ListBox)
                      Console.WriteLine("drives: " & String.Join(",", drives.Items.Cast(Of Object)()))
                      drives.SelectedItem = "E:\"
                      Console.WriteLine("files: " & String.Join(",", CType(Find(f, "lstFilename"), ListBox).Items.Cast(Of Object)()))
                      CType(Find(f, "cmdCancel"), Button).PerformClick()
                  End Sub, Sub() CType(Find(trend, "cmdExport"), Button).PerformClick())
    End Sub

    ''' <summary>Opens the main window as the loader does, then its screen n (ChangeScreen); returns that screen.</summary>
    Private Shared Function Start(Of T As Form)(ByVal n As Integer) As T
        Environment.CurrentDirectory = Environment.GetEnvironmentVariable("BENCH")
        Dim main As frmMain = Nothing
        Answering(Nothing, Sub()
                               main = New frmMain()
                               main.Show()
                               main.ChangeScreen(n)
                           End Sub)
        Return main.MdiChildren.OfType(Of T)().Single()
    End Function

    Private Shared Sub Click(ByVal Screen As Form, ByVal Page As String, ByVal Button As String)
        CType(Find(Screen, "tabSetup"), TabControl).SelectedTab = CType(Find(Screen, Page), TabPage)
        CType(Find(Screen, Button), Button).PerformClick()
    End Sub

    Private Shared Function Find(ByVal Parent As Control, ByVal Name As String) As Control
        Return Parent.Controls.Find(Name, True).First()
    End Function

    ''' <summary>
    ''' Runs Act on this thread, answering each modal dialog it opens once, from a timer: a message box is written on
    ''' stdout ("dialog: caption: text") and answered Yes or OK, another dialog is handed to Answer.
    ''' </summary>
    Private Shared Sub Answering(ByVal Answer As Action(Of Form), ByVal Act As Action)
        Dim answered As New HashSet(Of Form)
        Using t As New Timer With {.Interval = 200}
            AddHandler t.Tick, Sub()
                                   Dim f As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x.Visible AndAlso x.Modal)
                                   If f Is Nothing OrElse Not answered.Add(f) Then Exit Sub
                                   Dim msg As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                   If msg Is Nothing Then
                                       Answer?.Invoke(f)
                                       Exit Sub
                                   End If
                                   Console.WriteLine("dialog: " & f.Text & ": " & CStr(msg.GetValue(f)))
                                   Dim b As Button = f.Controls.OfType(Of Button)().OrderBy(Function(x) If(x.Text = "Yes", 0, 1)).First()
                                   b.PerformClick()
                               End Sub
            t.Start()
            Act()
        End Using
    End Sub

    ''' <summary>Runs a job in a process of its own; returns its stdout and stderr.</summary>
    Private Shared Function RunJob(ByVal Job As String, ByVal Bench As B310Bench) As String
        Dim testClass As Type = GetType(WinHostTests)
        Dim psi As New ProcessStartInfo("mono", """" & ChildExe() & """ """ & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Path.GetFileName(testClass.Assembly.Location)) & """ " & testClass.FullName & " " & Job) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        psi.EnvironmentVariables("BENCH") = Bench.Folder
        Using p As Process = Process.Start(psi)
            Dim out As Threading.Tasks.Task(Of String) = p.StandardOutput.ReadToEndAsync()
            Dim err As Threading.Tasks.Task(Of String) = p.StandardError.ReadToEndAsync()
            If Not p.WaitForExit(120000) Then p.Kill()
            Assert.True(p.HasExited AndAlso p.ExitCode = 0, Job & " did not end by itself: " & out.Result & err.Result)
            Return out.Result & err.Result
        End Using
    End Function

    ''' <summary>Seeds the drives, plugs the USB drive E:\ in and runs the job (RunJob).</summary>
    Private Shared Function RunWithUsb(ByVal d As WinDrives, ByVal Job As String, ByVal Bench As B310Bench) As String
        Seed(d.Root)
        Directory.CreateDirectory(d.Real("E:\"))
        Return RunJob(Job, Bench)
    End Function

    Private Shared Function Stubs(ByVal Name As String, <CallerFilePath> Optional ByVal Here As String = "") As String
        Return Path.GetFullPath(Path.Combine(Path.GetDirectoryName(Here), "..", "..", "stubs", Name))
    End Function

    Private Shared Function ChildExe(<CallerFilePath> Optional ByVal Here As String = "") As String
        Return Directory.GetFiles(Path.Combine(Path.GetDirectoryName(Here), "..", "Child", "bin"), "Child.exe", SearchOption.AllDirectories).First()
    End Function

    Private Shared Sub Seed(ByVal Root As String)
        Process.Start(New ProcessStartInfo("sh", """" & Stubs("seed-drives.sh") & """ """ & Root & """") With {.UseShellExecute = False}).WaitForExit()
    End Sub

End Class
