Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports B310CTRL
Imports DORVONIA.RalmeVo

''' <summary>
''' The alarms as the program opens them, in the main window that SetupScreenTests.Program starts against the B310
''' stand-in: the main window's Alarm button opens the alarm summary (FrmAlarmMain), whose row of a loop opens that
''' loop's alarm settings (Frmalarm); limits are typed on the number pad, the main window's timer scans the alarms
''' (TestAlarm) and shows them in its message line. A test process of its own (tests/run.sh).
''' </summary>
<Collection("B310 stand-in")>
Public Class AlarmTests
    Implements IClassFixture(Of SetupScreenTests.Program)

    Private ReadOnly P As SetupScreenTests.Program
    Private ReadOnly S As Screens
    Private Shared ReadOnly Globals As Type = GetType(frmMain).Assembly.GetType("DORVONIA.RalmeVo.Globals")
    Private Shared ReadOnly Module1 As Type = GetType(frmMain).Assembly.GetType("DORVONIA.RalmeVo.Module1")

    Public Sub New(ByVal Fixture As SetupScreenTests.Program)
        P = Fixture
        S = New Screens(Fixture)
    End Sub

    ''' <summary>Presses Alarm on the main window and then the summary's row of loop Name; returns its alarm settings.</summary>
    Private Function AlarmSettings(ByVal Name As String) As Frmalarm
        Dim summary As FrmAlarmMain = S.OnUi(Function()
                                               ' from any screen, also the alarm screen a test left open
                                               Globals.GetField("CurrentScreen").SetValue(Nothing, -1)
                                               Find(Of Button)(P.Main, "btnAlarm").PerformClick()
                                               Return Application.OpenForms.OfType(Of FrmAlarmMain)().Last()
                                           End Function)
        Dim row As Func(Of Button) = Function() Enumerable.Range(1, 10).Select(Function(i) Find(Of Button)(summary, "Button" & i)).FirstOrDefault(Function(b) b.Text = Name)
        Assert.True(B310Bench.WaitFor(Function() S.OnUi(row) IsNot Nothing, 10), "the alarm summary has no row " & Name)
        Return S.OnUi(Function()
                        row().PerformClick()
                        Return Application.OpenForms.OfType(Of Frmalarm)().Last()
                    End Function)
    End Function

    <Fact>
    Public Sub AbsoluteLimitsTypedOnTheAlarmScreenAreKeptOverARestart()
        Dim settings As Frmalarm = AlarmSettings("Temp")
        S.TypeOn(Find(Of TextBox)(settings, "txtLowLimitA"), "10")
        S.TypeOn(Find(Of TextBox)(settings, "txtHighLimitA"), "40")
        Assert.Equal({10.0F, 40.0F}, {Screens.UnitLoop(1).ABSLowLimit, Screens.UnitLoop(1).ABSHighLimit})
        Assert.Equal({"10", "40"}, {S.Saved(1, "ABSLow"), S.Saved(1, "ABSHigh")})

        ' A restart: the loop as a new controller's holds it (no limits), then the start's read of the unit file.
        Screens.UnitLoop(1).ABSLowLimit = 0
        Screens.UnitLoop(1).ABSHighLimit = 0
        S.OnUi(Sub() Module1.GetMethod("SendFileDBtoDLL").Invoke(Nothing, {0, 1}))
        Assert.Equal({10.0F, 40.0F}, {Screens.UnitLoop(1).ABSLowLimit, Screens.UnitLoop(1).ABSHighLimit})
        Assert.Equal({"10", "40"}, {S.Saved(1, "ABSLow"), S.Saved(1, "ABSHigh")})
        settings = AlarmSettings("Temp")
        Assert.Equal({10.0, 40.0}, {Val(S.Shows(settings, "txtLowLimitA")), Val(S.Shows(settings, "txtHighLimitA"))})
    End Sub

    <Fact>
    Public Sub AReadingPastItsAbsoluteLimitRaisesTheAlarmAndAcknowledgeMovesItToTheHistory()
        Dim alarms As String = P.Drives.Real("D:\Active\NBSALM00.txt"), history As String = P.Drives.Real("D:\Active\NBSHIS00.txt")
        Dim settings As Frmalarm = AlarmSettings("Temp")
        ' Temp reads about 37, its setpoint, on the stand-in.
        S.TypeOn(Find(Of TextBox)(settings, "txtHighLimitA"), "15")
        S.OnUi(Sub() Find(Of CheckBox)(settings, "chkEnableA").Checked = True)

        Assert.True(B310Bench.WaitFor(Function() Regex.IsMatch(File.ReadAllText(alarms), "\|1\|Temp\|[^|]+\|1\|ABS High Alarm\|\|"), 20), "no alarm in the alarm file")
        Assert.True(B310Bench.WaitFor(Function() S.Shows(P.Main, "P2LabelErrMsg").EndsWith("Temp --- ABS High Alarm"), 20), "no alarm in the message line: " & S.Shows(P.Main, "P2LabelErrMsg"))
        Assert.True(B310Bench.WaitFor(Function() S.OnUi(Function() Find(Of Button)(settings, "cmdAck").Visible), 10), "no Acknowledge on the alarm settings")

        S.OnUi(Sub() Find(Of Button)(settings, "cmdAck").PerformClick())
        Assert.DoesNotContain("|Temp|", File.ReadAllText(alarms))
        Assert.Matches("\|1\|Temp\|[^|]+\|1\|ABS High Alarm\|[^|]+\|", File.ReadAllText(history))
        Assert.True(B310Bench.WaitFor(Function() Not S.Shows(P.Main, "P2LabelErrMsg").Contains("Temp"), 20), "the message line still shows the alarm")
        S.OnUi(Sub() Find(Of CheckBox)(settings, "chkEnableA").Checked = False)
    End Sub

    <Fact>
    Public Sub RemovingAHistoryRecordKeepsEachOtherRecordOnItsOwnLine()
        Dim history As String = P.Drives.Real(CStr(Globals.GetField("gsAlmHisFile03").GetValue(Nothing)))
        Dim kept As String() = {"1|2|pH-1|02 Mar 2026   10:00:00|1|ABS Low Alarm|02 Mar 2026   10:05:00|", "3|3|DO-1|02 Mar 2026   11:00:00|1|ABS High Alarm|02 Mar 2026   11:05:00|"}
        File.WriteAllText(history, String.Join(vbCrLf, {kept(0), "2|1|Temp|02 Mar 2026   10:30:00|1|ABS High Alarm|02 Mar 2026   10:35:00|", kept(1)}) & vbCrLf)

        S.OnUi(Sub() Module1.GetMethod("RemoveHisRecord", BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic).Invoke(Nothing, {3, 2}))

        Assert.Equal(kept, File.ReadAllLines(history))
    End Sub

    ''' <summary>A loop's alarm shutdown list naming loops 0 to 30 ("0|1|...|30|", 81 characters): each is in its shutdown mask.</summary>
    <Fact>
    Public Sub ALongShutdownList_MasksEveryListedLoop()
        Dim shut As String(,) = CType(Globals.GetField("gAlmShut").GetValue(Nothing), String(,))
        Dim mask As Boolean(,,) = CType(Globals.GetField("gShutMask").GetValue(Nothing), Boolean(,,))
        Dim build As Action = Sub() S.OnUi(Sub() Module1.GetMethod("BuildShutDnMask").Invoke(Nothing, {0, 31}))
        Dim was As String = shut(0, 31)
        Try
            shut(0, 31) = String.Concat(Enumerable.Range(0, 31).Select(Function(i) i & "|"))
            build()
            Assert.True(Enumerable.Range(0, 31).All(Function(i) mask(0, 31, i)))
        Finally
            shut(0, 31) = was
            build()
        End Try
    End Sub

End Class
