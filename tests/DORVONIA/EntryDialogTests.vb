Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports B310CTRL
Imports DORVONIA.RalmeVo

''' <summary>
''' The number pad (frmInNumber) and the text keyboard (frmkbd) as the program's screens open them, in the main
''' window that SetupScreenTests.Program starts against the B310 stand-in: their keys pressed with PerformClick
''' from a timer on the UI thread while the dialog is up. A test process of its own (tests/run.sh).
''' </summary>
<Collection("B310 stand-in")>
Public Class EntryDialogTests
    Implements IClassFixture(Of SetupScreenTests.Program)

    Private Shared ReadOnly Globals As Type = GetType(frmMain).Assembly.GetType("DORVONIA.RalmeVo.Globals")
    Private ReadOnly P As SetupScreenTests.Program

    Public Sub New(ByVal Fixture As SetupScreenTests.Program)
        P = Fixture
    End Sub

    Private Shared Function G(ByVal Name As String) As Object
        Return Globals.GetField(Name).GetValue(Nothing)
    End Function

    Private Shared Function Temp() As clsB310Loop
        Return Screens.UnitLoop(1)
    End Function

    ''' <summary>
    ''' Runs Act on the UI thread; each modal dialog it opens gets Keys once (a message box: its OK button).
    ''' </summary>
    Private Sub OnUI(ByVal Keys As Action(Of Form), ByVal Act As Action)
        P.Main.Invoke(Sub()
                          Dim seen As New HashSet(Of Form)
                          Dim t As New System.Windows.Forms.Timer With {.Interval = 100}
                          AddHandler t.Tick, Sub()
                                                 Dim f As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x.Visible AndAlso x.Modal)
                                                 If f Is Nothing OrElse Not seen.Add(f) Then Return
                                                 If TypeOf f Is frmInNumber OrElse TypeOf f Is frmkbd Then Keys(f) Else Press(f, "OK")
                                             End Sub
                          t.Start()
                          Try
                              Act()
                          Finally
                              t.Dispose()
                          End Try
                      End Sub)
        Assert.Null(P.Failed)
    End Sub

    ''' <summary>Presses the dialog's buttons by caption, one after another.</summary>
    Private Shared Sub Press(ByVal f As Form, ParamArray Captions As String())
        For Each c As String In Captions
            Dim b As Button = Controls(f).OfType(Of Button)().First(Function(x) x.Visible And x.Text = c)
            b.PerformClick()
        Next
    End Sub

    Private Shared Function Controls(ByVal c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(Controls(x)))
    End Function

    ''' <summary>Clicks a control as a touch on it does (its Click handlers run).</summary>
    Private Shared Sub Touch(ByVal Parent As Control, ByVal Name As String)
        Dim c As Control = Parent.Controls.Find(Name, True).First()
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Types on frmkbd: Text into the box it starts on, then into each named box in turn (touched first); then
    ''' presses Finish.
    ''' </summary>
    Private Shared Function Keyboard(ByVal Finish As String, ByVal Text As String, ParamArray More As String()) As Action(Of Form)
        Return Sub(f)
                   Press(f, Text.Select(Function(ch) CStr(ch)).ToArray())
                   For i As Integer = 0 To More.Length - 1 Step 2
                       Touch(f, More(i))
                       Press(f, More(i + 1).Select(Function(ch) CStr(ch)).ToArray())
                   Next
                   Press(f, Finish)
               End Sub
    End Function

    ''' <summary>The alarm settings screen of unit 0's Temp loop, as the alarm summary opens it.</summary>
    Private Function AlarmScreen() As Form
        Return CType(P.Main.Invoke(Function()
                                       Dim f As New Frmalarm With {.MdiParent = P.Main, .Visible = False}
                                       f.UnitNumber = 0
                                       f.LoopNumber = 1
                                       f.Show()
                                       Return f
                                   End Function), Form)
    End Function

    <Fact>
    Public Sub Pad_SetpointTypedOnTheAlarmScreen_ReachesTheUnit()
        Dim f As Form = AlarmScreen()
        Try
            OnUI(Sub(d) Press(d, "4", "5", "OK"), Sub() Touch(f, "txtSetpoint"))

            Assert.Equal("45", CStr(P.Main.Invoke(Function() f.Controls.Find("txtSetpoint", True)(0).Text)))
            ' Only the stand-in moves the reading: it controls toward the setpoint it was sent.
            Assert.True(B310Bench.WaitFor(Function() Math.Abs(Temp().CurrValue - 45) < 0.5, 15), "CurrValue " & Temp().CurrValue)
        Finally
            P.Main.Invoke(Sub() f.Close())
        End Try
    End Sub

    <Fact>
    Public Sub Pad_ClampsToTheLimitsItIsGiven_AndLeavesValuesWithoutLimits()
        Dim f As Form = AlarmScreen()
        Try
            ' The setpoint pad gets the loop's setpoint limits: 999 becomes the high limit.
            OnUI(Sub(d) Press(d, "9", "9", "9", "OK"), Sub() Touch(f, "txtSetpoint"))
            Assert.Equal(Temp().SPHighLimit, Temp().SetPoint)
            Assert.True(Temp().SPHighLimit < 999)

            ' The alarm limit pad gets no limits: 95.5 is kept, not clamped to 0.
            OnUI(Sub(d) Press(d, "9", "5", ".", "5", "OK"), Sub() Touch(f, "txtHighLimitA"))
            Assert.Equal(95.5F, Temp().ABSHighLimit)
        Finally
            P.Main.Invoke(Sub() f.Close())
        End Try
    End Sub

    ''' <summary>
    ''' The pad as the cascade screen's CallNumber opens it for a cascade to the Air loop whose outputs run
    ''' MinOut..MaxOut, for the start (change item 31) or end output (33): Keys typed, then OK. Returns the Air loop.
    ''' </summary>
    Private Function CascadePad(ByVal Item As Integer, ByVal MinOut As Double, ByVal MaxOut As Double, ByVal Keys As String) As clsB310Loop
        OnUI(Sub(d) Press(d, Keys.Select(Function(ch) CStr(ch)).Concat({"OK"}).ToArray()),
             Sub()
                 Dim pad As New frmInNumber With {.Visible = False}
                 pad.SetMasterCtl(New TextBox)
                 pad.SetUnitLoop(0, 9)
                 pad.IsPump(False)
                 pad.SetExistingValue(If(Item = 31, "@ Start Output", "@ End Output"), CStr(If(Item = 31, MinOut, MaxOut)))
                 pad.SetLimits(-100, 100)
                 pad.SetCascOut(MinOut, MaxOut)
                 pad.SetChangeItem(Item)
                 pad.Cascade(1, "DO-1 to Air")
                 pad.ShowDialog()
             End Sub)
        Return Screens.UnitLoop(9)
    End Function

    <Fact>
    Public Sub Pad_NewCascadeStartOutput_SendsTheGainTheCascadeScreenReadsBack()
        Dim air As clsB310Loop = CascadePad(31, 0, 80, "20")
        Assert.Equal(20.0F, air.CascadeOffset)
        ' The cascade screen reads the end output back as 100 / gain + offset.
        Assert.Equal(80.0, 100 / air.CascadeGain + air.CascadeOffset, 3)
    End Sub

    <Fact>
    Public Sub Pad_EndOutputEqualToTheStart_SendsAFiniteGain()
        ' The span 100..100 is widened to 99..100 as the cascade screen's save does, instead of sending 100 / 0.
        Dim air As clsB310Loop = CascadePad(33, 100, 80, "100")
        Assert.Equal(100.0F, air.CascadeGain)
        Assert.Equal(99.0F, air.CascadeOffset)
    End Sub

    <Fact>
    Public Sub Keyboard_AddsAUser_LogsOnAndChangesThePassword_CancelLogsNobodyOn()
        Dim sec As Object = G("gSecurityObj")
        Dim main As Control = P.Main

        ' Setup screen, security page: security on, and a user added on the keyboard (name, password, confirmation).
        OnUI(Keyboard("OK", "oper", "txtPW", "tulip", "txtCfm", "tulip"),
             Sub()
                 CType(P.Setup.Controls.Find("tabSetup", True)(0), TabControl).SelectedTab = CType(P.Setup.Controls.Find("tabAdmin", True)(0), TabPage)
                 CType(P.Setup.Controls.Find("chkEnSec", True)(0), CheckBox).Checked = True
                 CType(P.Setup.Controls.Find("btnAddUsr", True)(0), Button).PerformClick()
             End Sub)
        Assert.Equal("tulip", sec.GetUserByName("OPER").Password)
        ' The main window's timer shows the User button once security is on.
        Assert.True(B310Bench.WaitFor(Function() CBool(P.Main.Invoke(Function() main.Controls.Find("btnSec", True)(0).Visible)), 10))

        ' User > Log On, answered with Cancel: nobody new is logged on.
        Dim logOn As Action = Sub()
                                  CType(main.Controls.Find("btnSec", True)(0), Button).PerformClick()
                                  CType(main.Controls.Find("btnLogOn", True)(0), Button).PerformClick()
                              End Sub
        OnUI(Keyboard("Cancel", "oper", "txtPW", "tulip"), logOn)
        Dim who As Object = sec.CurrentUser
        Assert.True(who Is Nothing OrElse who.UserName <> "OPER")
        Assert.Equal(100, CInt(G("CurrentPrivilegeLevel")))

        ' Log On with OK: the user is on, with the level the setup screen gave, and the screen buttons work.
        OnUI(Keyboard("OK", "oper", "txtPW", "tulip"), logOn)
        Assert.Equal("OPER", CStr(sec.CurrentUser.UserName))
        Assert.Equal(10, CInt(G("CurrentPrivilegeLevel")))
        Assert.True(CBool(P.Main.Invoke(Function() main.Controls.Find("btnSetup", True)(0).Enabled)))

        ' Change Password: old password, then the new one.
        OnUI(Keyboard("OK", "tulip", "txtCfm", "lotus"),
             Sub()
                 CType(main.Controls.Find("btnSec", True)(0), Button).PerformClick()
                 CType(main.Controls.Find("btnChgPW", True)(0), Button).PerformClick()
             End Sub)
        Assert.Equal("lotus", sec.GetUserByName("OPER").Password)
    End Sub

    <Fact>
    Public Sub Security_AUserWithLettersBeyondAscii_IsWrittenToTheSecurityFileAndReadBack()
        Dim sec As Object = G("gSecurityObj")
        sec.AddUser("José", "crème", 10)
        Try
            ' A new security object reads the users from the file (D:\Active\SecurityInfo.dat).
            Dim again As Object = Activator.CreateInstance(sec.GetType())
            Assert.Equal("crème", CStr(again.GetUserByName("JOSÉ").Password))
        Finally
            sec.RemoveUser("José")
        End Try
    End Sub

End Class
