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

    Public Sub New(ByVal Fixture As SetupScreenTests.Program)
        P = Fixture
    End Sub

    Private Shared Function Temp() As clsB310Loop
        Return CType(GetType(frmMain).Assembly.GetType("DORVONIA.RalmeVo.Globals").GetField("goLoops").GetValue(Nothing), clsB310Loop(,))(0, 1)
    End Function

    ''' <summary>What f returns, run on the main window's UI thread (see the other OnUi).</summary>
    Private Function OnUi(Of T)(ByVal f As Func(Of T)) As T
        Dim res As T
        OnUi(Sub() res = f())
        Return res
    End Function

    ''' <summary>Runs a on the main window's UI thread and fails on what that thread threw.</summary>
    Private Sub OnUi(ByVal a As Action)
        P.Main.Invoke(a)
        Assert.Null(P.Failed)
    End Sub

    ''' <summary>Presses Alarm on the main window and then the summary's row of loop Name; returns its alarm settings.</summary>
    Private Function AlarmSettings(ByVal Name As String) As Frmalarm
        Dim summary As FrmAlarmMain = OnUi(Function()
                                               ' from any screen, also the alarm screen a test left open
                                               GetType(frmMain).Assembly.GetType("DORVONIA.RalmeVo.Globals").GetField("CurrentScreen").SetValue(Nothing, -1)
                                               Find(Of Button)(P.Main, "btnAlarm").PerformClick()
                                               Return Application.OpenForms.OfType(Of FrmAlarmMain)().Last()
                                           End Function)
        Dim row As Func(Of Button) = Function() Enumerable.Range(1, 10).Select(Function(i) Find(Of Button)(summary, "Button" & i)).FirstOrDefault(Function(b) b.Text = Name)
        Assert.True(B310Bench.WaitFor(Function() OnUi(row) IsNot Nothing, 10), "the alarm summary has no row " & Name)
        Return OnUi(Function()
                        row().PerformClick()
                        Return Application.OpenForms.OfType(Of Frmalarm)().Last()
                    End Function)
    End Function

    ''' <summary>Touches a limit box of the alarm settings, which opens the number pad, and types Value and OK on it.</summary>
    Private Sub TypeOn(ByVal s As Frmalarm, ByVal Box As String, ByVal Value As String)
        Dim keys As New Queue(Of String)(Value.Select(Function(c) CStr(c)).Concat({"OK"}))
        Dim click As MethodInfo = GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance)
        OnUi(Sub()
                 Using t As New System.Windows.Forms.Timer With {.Interval = 100}
                     AddHandler t.Tick, Sub()
                                            Dim pad As frmInNumber = Application.OpenForms.OfType(Of frmInNumber)().FirstOrDefault(Function(f) f.Visible)
                                            If pad Is Nothing Or keys.Count = 0 Then Exit Sub
                                            Dim key As String = keys.Dequeue()
                                            Find(Of Panel)(pad, "Panel1").Controls.OfType(Of Button)().First(Function(b) b.Text = key).PerformClick()
                                        End Sub
                     t.Start()
                     click.Invoke(Find(Of TextBox)(s, Box), {EventArgs.Empty})
                 End Using
             End Sub)
        Assert.Empty(keys)
    End Sub

    ''' <summary>Temp's value of Key in the unit's saved settings (section [01] of D:\Active\CONTROL0.CFG).</summary>
    Private Function Saved(ByVal Key As String) As String
        Return Regex.Match(File.ReadAllText(P.Drives.Real("D:\Active\CONTROL0.CFG")), "\[01\][^\[]*?\n" & Key & "=([^\r\n]*)").Groups(1).Value
    End Function

    Private Function Shows(ByVal f As Form, ByVal Name As String) As String
        Return OnUi(Function() f.Controls.Find(Name, True).First().Text)
    End Function

    <Fact>
    Public Sub AbsoluteLimitsTypedOnTheAlarmScreenAreKeptOverARestart()
        Dim s As Frmalarm = AlarmSettings("Temp")
        TypeOn(s, "txtLowLimitA", "10")
        TypeOn(s, "txtHighLimitA", "40")
        Assert.Equal({10.0F, 40.0F}, {Temp().ABSLowLimit, Temp().ABSHighLimit})
        Assert.Equal({"10", "40"}, {Saved("ABSLow"), Saved("ABSHigh")})

        ' A restart: the loop as a new controller's holds it (no limits), then the start's read of the unit file.
        Temp().ABSLowLimit = 0
        Temp().ABSHighLimit = 0
        OnUi(Sub() GetType(frmMain).Assembly.GetType("DORVONIA.RalmeVo.Module1").GetMethod("SendFileDBtoDLL").Invoke(Nothing, {0, 1}))
        Assert.Equal({10.0F, 40.0F}, {Temp().ABSLowLimit, Temp().ABSHighLimit})
        Assert.Equal({"10", "40"}, {Saved("ABSLow"), Saved("ABSHigh")})
        s = AlarmSettings("Temp")
        Assert.Equal({10.0, 40.0}, {Val(Shows(s, "txtLowLimitA")), Val(Shows(s, "txtHighLimitA"))})
    End Sub

    <Fact>
    Public Sub AReadingPastItsAbsoluteLimitRaisesTheAlarmAndAcknowledgeMovesItToTheHistory()
        Dim alarms As String = P.Drives.Real("D:\Active\NBSALM00.txt"), history As String = P.Drives.Real("D:\Active\NBSHIS00.txt")
        Dim s As Frmalarm = AlarmSettings("Temp")
        ' Temp reads about 37, its setpoint, on the stand-in.
        TypeOn(s, "txtHighLimitA", "15")
        OnUi(Sub() Find(Of CheckBox)(s, "chkEnableA").Checked = True)

        Assert.True(B310Bench.WaitFor(Function() Regex.IsMatch(File.ReadAllText(alarms), "\|1\|Temp\|[^|]+\|1\|ABS High Alarm\|\|"), 20), "no alarm in the alarm file")
        Assert.True(B310Bench.WaitFor(Function() Shows(P.Main, "P2LabelErrMsg").EndsWith("Temp --- ABS High Alarm"), 20), "no alarm in the message line: " & Shows(P.Main, "P2LabelErrMsg"))
        Assert.True(B310Bench.WaitFor(Function() OnUi(Function() Find(Of Button)(s, "cmdAck").Visible), 10), "no Acknowledge on the alarm settings")

        OnUi(Sub() Find(Of Button)(s, "cmdAck").PerformClick())
        Assert.DoesNotContain("|Temp|", File.ReadAllText(alarms))
        Assert.Matches("\|1\|Temp\|[^|]+\|1\|ABS High Alarm\|[^|]+\|", File.ReadAllText(history))
        Assert.True(B310Bench.WaitFor(Function() Not Shows(P.Main, "P2LabelErrMsg").Contains("Temp"), 20), "the message line still shows the alarm")
        OnUi(Sub() Find(Of CheckBox)(s, "chkEnableA").Checked = False)
    End Sub

End Class
