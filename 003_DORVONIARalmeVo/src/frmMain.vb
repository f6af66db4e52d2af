Option Explicit On 

Imports B310CTRL
Imports System.IO
Imports System.Management
Imports SequenceController

''' <summary>
''' MDI container that owns every operator screen. Only one child form is open at a time: it is held
''' in CurrentForm and is closed and disposed before the next one is created. The screen choice is
''' kept in two places: CurrentScreen holds what is shown, and gCurrentScreen holds, per unit, what
''' to restore when that unit is selected again. Values of 32 and up in gCurrentScreen mean a gauge
''' for loop value − 32. Timer1 drives all periodic work once per second through Timer1_Tick1.
''' </summary>
Public Class frmMain

    ''' <summary>
    ''' Set while a tick's main work runs, and a tick that finds it set returns at once. MsgBox
    ''' calls inside that work run a modal message loop, and the Windows Forms timer can fire again
    ''' during it. Without this guard, updates would nest inside each other.
    ''' </summary>
    Private TimerFlag As Boolean
    ''' <summary>
    ''' Number of coming ticks on which MainUpdate1 is skipped; it drops by one per tick while
    ''' positive. The clock, logoff, vessel-light and SCADA parts of the tick still run during the
    ''' delay.
    ''' </summary>
    Public UpdateDelay As Integer = 0
    ''' <summary>
    ''' Set to the load time once the first screen is up. While it holds a value, MainUpdate1 draws
    ''' unit buttons in their alarm colours. When no alarm message is found, the message line shows
    ''' a power-restored notice with this time.
    ''' </summary>
    Public RestartTime As Date = Nothing
    ''' <summary>
    ''' One value per unit for units 0–3, zeroed in the constructor.
    ''' </summary>
    Public TopLoopNum(3) As Integer

    ''' <summary>
    ''' Cursor of the alarm message rotation in MainUpdate1: the unit and loop of the last message
    ''' shown. The search resumes at the slot after it, so successive messages step through all
    ''' alarms instead of repeating the first one. Loop value 32 marks the hardware-module slot, and
    ''' the starting −1 makes the first search begin at loop 0.
    ''' </summary>
    Private LastAlmUnit As Integer = 0
    Private LastAlmLoop As Integer = -1
    ''' <summary>
    ''' Counts ticks up to 5, so with the one-second timer the message line is refreshed every five
    ''' seconds.
    ''' </summary>
    Private LastAlmCnt As Integer = 0

    'vessel light timer
    Private VesselLightTimer As Integer = 0

    ''' <summary>
    ''' What the start loader reads once the form has closed (LoadPrograms): non-zero asks it to
    ''' commit the write filter and reboot; 0, the default, is a plain exit.
    ''' </summary>
    Public ExitCode As Integer = 0

    ''' <summary>
    ''' Brings the panel from power-up to a configured state before the form is shown. It checks the
    ''' data partition, loads the main settings and language, and ensures a single instance. It then
    ''' opens the control bus, waits for hardware, and prepares alarm files, settings and shutdown
    ''' tables. Load relies on this having run, because it reads objControlBus, UnitIni and the
    ''' module flags set here. Any exception shows a message box, is logged, and leaves the
    ''' remaining steps undone.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Dim bRunning As Boolean
        Dim iUnit As Integer
        Dim iLoop As Integer
        Dim iScans As Integer
        Dim procs() As Process
        Dim iFoundType As Integer
        Dim iModule As Integer
        Dim iPin As Integer
        Dim iState As Integer
        Dim iDir As Integer
        Dim bResult As Boolean

        Try
            gSBCType = GetSBCType()
            ' Without the data directory the program stops here with End, which ends the process
            ' without raising the form's closing events.
            If Not Directory.Exists("D:\Active\") Then
                MsgBox("The Writable Flash partition is corrupt. The program will shut down. " & ControlChars.CrLf & "Contact the Zenbrook service department at www.zenbrook.example.", MsgBoxStyle.Critical, "Flash Configuration Error")
                End
            End If

            ' Must run before the language switch below, which reads MainIni.Language. A language
            ' value not matched by any Case leaves RM.Language as the class sets it.
            FillMainIni()

            SynopticOn(0) = True
            For iUnit = 1 To 3
                SynopticOn(iUnit) = False
            Next iUnit

            MakeResMgr()

            bRunning = False
            ' If another instance is already running, this one closes itself and skips all further
            ' setup.
            bRunning = isProcessRunning()
            If bRunning Then
                Close()
                Exit Sub
            End If

            ' Any running process with this name is stopped before the control bus is opened; only
            ' the first match is killed.
            procs = Process.GetProcessesByName("NBSUtility")
            If procs.GetLength(0) > 0 Then
                procs(0).Kill()
            End If

            ' Publishes this form globally; other code, including CallGauge and the alarm
            ' rotation, reaches the main screen through MainForm.
            MainForm = Me

            ' Clears the per-unit module state for 4 units × 8 modules: active, in alarm, and
            ' alarm acknowledged. The alarm rotation in MainUpdate1 reads the last two.
            For iUnit = 0 To 3
                TopLoopNum(iUnit) = 0
                For iModule = 0 To 7
                    gHdwModuleActive(iUnit, iModule) = False
                    gHdwModuleAlarm(iUnit, iModule) = False
                    gHdwModuleAlmAck(iUnit, iModule) = False
                Next iModule
            Next iUnit

            ' The filter level is set right after creation. Every logging call in this class
            ' checks EvLogger for Nothing first.
            EvLogger = New clsQUAVOVEXEventLogger("D:\Active\EventLog.log", "ZenbrookCTRL event log")
            EvLogger.FilterLevel = clsQUAVOVEXEventLogger.LogType.None
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.INFO, clsQUAVOVEXEventLogger.LogTargets.FILE, "frmMain Created")

            ' Any existing bus object is disposed before a new one is created.
            If objControlBus IsNot Nothing Then
                objControlBus.Dispose()
                objControlBus = Nothing
            End If

            objControlBus = New clsB310ControlBus(1, 38400)
            ' Settings written from SCADA are kept in the unit's files as the screens keep their own.
            With objControlBus.Controllers(0).SCADAPortObj
                AddHandler .SaveDBValueRequest, AddressOf SaveDBValue
                AddHandler .SaveControlIniValueRequest, AddressOf SaveControlIniValue
                AddHandler .SaveCalibrationValueRequest, AddressOf SaveCalibrationValue
            End With

            ' Waits for the bus to report unit types. Each pass sleeps 5 s on the UI thread, then
            ' copies the four controllers' UnitType into UnitIni, so five passes block start-up
            ' for about 25 s. A type from unit 0 other than −1 is taken as it is; failing that,
            ' type 0 is accepted if any of units 1–3 reports 0. Example: unit 0 reports −1 and
            ' unit 2 reports 0, so iFoundType becomes 0 and the loop ends. ScanFlag is set on the
            ' bus at the end of every pass.
            iFoundType = -1
            iScans = 0
            Do
                System.Threading.Thread.Sleep(5000)
                UnitIni(0).UnitType = objControlBus.Controllers(0).UnitType
                UnitIni(1).UnitType = objControlBus.Controllers(1).UnitType
                UnitIni(2).UnitType = objControlBus.Controllers(2).UnitType
                UnitIni(3).UnitType = objControlBus.Controllers(3).UnitType

                If UnitIni(0).UnitType <> -1 Then
                    iFoundType = UnitIni(0).UnitType
                ElseIf UnitIni(1).UnitType = 0 Then
                    iFoundType = 0
                ElseIf UnitIni(2).UnitType = 0 Then
                    iFoundType = 0
                ElseIf UnitIni(3).UnitType = 0 Then
                    iFoundType = 0
                End If

                iScans += 1
                objControlBus.ScanFlag = True
            Loop While iFoundType = -1 And iScans < 5

            ' After five empty scans only a message is shown, and UnitIni keeps the types read.
            ' Otherwise all four units are given the one type found, so every unit is handled as
            ' the same model.
            If iFoundType = -1 Then
                MsgBox("No hardware found after five scans.  Please check connections.")
            Else
                For iUnit = 0 To 3
                    UnitIni(iUnit).UnitType = iFoundType
                Next iUnit
            End If

            ' Hides the mouse pointer for touch use; frmMain_KeyPress can show it again. The
            ' driver check and GPIO set-up run only when controller 0's New510 flag is set. They
            ' prepare the GPIO output used for the audible alarm, and a missing GPIO only produces
            ' a warning.
            If UCase("D:\") = "D:\" Then
                Cursor.Hide()
                If objControlBus.Controllers(0).New510 Then
                    CheckSusiDriverStatus()
                End If
                CheckEWFStatus()

                iPin = 0
                iState = 0
                iDir = 0
                If objControlBus.Controllers(0).New510 Then
                    bResult = SusiIOAvailable()
                    If Not bResult Then
                        MsgBox("GPIO is not available - No Audible Alarm Functionality.")
                    End If
                    bResult = SusiIOSetDirection(1, 0, iDir)
                    bResult = SusiIOWriteEx(1, 1)
                End If
            End If

            ' The data logger is created here, before Load fills goLoops with the controllers'
            ' loop objects. The trend screen refuses to open while gobjLogger is Nothing.
            gobjLogger = New clsDataLogger(goLoops)
            ' Back-dated by one minute from the current time.
            dLastTotalUpdate = DateAdd(DateInterval.Minute, -1, Now)

            SetMainDirectory()

            ' Each of the four units gets its own active-alarm file and its own history alarm
            ' file, indexed 0–3.
            CreateAlarmFile(0)
            CreateAlarmFile(1)
            CreateAlarmFile(2)
            CreateAlarmFile(3)
            CreateHistoryAlarmFile(0)
            CreateHistoryAlarmFile(1)
            CreateHistoryAlarmFile(2)
            CreateHistoryAlarmFile(3)

            SetDefaultValues()
            LoadDefaultSettingsFile(0)
            LoadDefaultSettingsFile(1)

            ' Per-unit settings are read, then each unit's current UnitType is written back to
            ' that unit's control settings under the key UnitType.
            For iUnit = 0 To 3
                FillUnitIni(iUnit)
                SaveControlIniValue(iUnit, "UnitType", CStr(UnitIni(iUnit).UnitType))
            Next iUnit

            System.Threading.Thread.Sleep(3000)

            ' Panels are styled after RM exists, because they take their texts from it.
            ' SetupPanel5 also reads the unit names that FillUnitIni has just loaded.
            SetupPanel1()
            SetupPanel2()
            SetupPanel3()
            SetupPanel5()

            ' Resets the shutdown tables for 4 units × 32 loops. The shutdown string is set to
            ' "255" and BuildShutDnMask is called for that loop right after. Resume mode becomes 0
            ' and no loop is marked shut down.
            For iUnit = 0 To 3
                For iLoop = 0 To 31
                    gAlmShut(iUnit, iLoop) = "255"
                    BuildShutDnMask(iUnit, iLoop)
                    gAlmResumeMode(iUnit, iLoop) = 0
                    gIsShutDown(iUnit, iLoop) = False
                Next iLoop
            Next iUnit

            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.INFO, clsQUAVOVEXEventLogger.LogTargets.FILE, "frmMain Controls Setup")

        Catch ex As Exception
            MsgBox("Error in frmMain.New: " & ex.ToString())
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Setting this writes the value, as a string, into the title label P1LabelForm, the same label
    ''' ChangeScreenDisp writes.
    ''' </summary>
    Public Property SetFormLabel(ByVal sTemp As String)
        Get

        End Get
        Set(ByVal Value)
            Me.P1LabelForm.Text = CType(Value, String)
        End Set
    End Property
    Public Property NumberofButtons()
        Get

        End Get
        Set(ByVal Value)
            If Value = 8 Then
                iNumberButtons = 8
            ElseIf Value = 10 Then
                iNumberButtons = 10
            Else
                iNumberButtons = 8
            End If
            iNumberButtons = CType(Value, Integer)
        End Set
    End Property
    ''' <summary>
    ''' Switches the child area to screen iScrn: 0 summary or synoptic, 1 calibration, 2 cascade, 3
    ''' trend, 4 pumps, 5 alarms, 6 sterilize, 8 setup. A value of −1 only resets the bookkeeping to
    ''' the summary. The previous child form is closed and disposed and all screen buttons return to
    ''' default colours. The new form is then created as an MDI child and its button highlighted.
    ''' The title is the resource text plus " - OIT Locked" when the unit is locked. Every call also
    ''' restarts the auto-logoff count.
    ''' </summary>
    Public Sub ChangeScreen(ByVal iScrn As Integer)
        Try
            Dim stemp As String
            Dim stemp2 As String = ""
            stemp = ""
            Dim iTemp As Integer

            iTemp = 0

            ' The locked suffix appears at once here and again at the end, together with the new
            ' screen's title.
            If objController(UnitNumber).OITLocked Then
                stemp = RM.Rs("MAINS") & " - OIT Locked"
                ChangeScreenDisp(stemp)
            End If

            LogOffTimer = 0

            ' −1 sets the state to the summary without touching the open child form. ChangeUnit
            ' and ChangeOperMode use it when leaving a locked state.
            If iScrn = -1 Then
                CurrentScreen = 0
                gCurrentScreen(UnitNumber) = 0
                SynopticOn(UnitNumber) = False
                ChangeScreenDisp(RM.Rs("SUMSC"))
                Exit Sub
            End If

            ' Selecting the screen already shown works as follows. On the main screen with an
            ' active unit, it toggles between summary and synoptic and goes on to rebuild the
            ' form. On the main screen of an inactive unit showing synoptic, it drops back to the
            ' summary. Anything else returns without change. Example: summary shown, Main pressed,
            ' SynopticOn flips to True, and case 0 below builds the synoptic form.
            If iScrn = CurrentScreen Then
                If CurrentScreen = 0 And objController(UnitNumber).Active Then
                    SynopticOn(UnitNumber) = Not SynopticOn(UnitNumber)
                ElseIf iScrn = 0 And Not objController(UnitNumber).Active And SynopticOn(UnitNumber) Then
                    SynopticOn(UnitNumber) = False
                    SetMainButtonText(False)
                    picScrLbl.Image = picSummary.Image
                Else
                    Exit Sub
                End If

            ElseIf CurrentScreen = 0 Then
                ' Leaving the main screen: the Main button is set to name the view that Main will
                ' bring back, which is the synoptic when SynopticOn is set.
                SetMainButtonText(SynopticOn(UnitNumber))
            End If

            CurrentScreen = iScrn
            gCurrentScreen(UnitNumber) = iScrn

            ' GC.Collect runs straight after the old child form is disposed.
            If CurrentForm IsNot Nothing Then
                CurrentForm.Close()
                CurrentForm.Dispose()
                CurrentForm = Nothing
                GC.Collect()
            End If

            btnMain.BackColor = clrButtonDefaultBack
            btnMain.ForeColor = clrButtonDefaultFore

            btnCal.BackColor = clrButtonDefaultBack
            btnCal.ForeColor = clrButtonDefaultFore

            btnCasc.BackColor = clrButtonDefaultBack
            btnCasc.ForeColor = clrButtonDefaultFore

            btnTrend.BackColor = clrButtonDefaultBack
            btnTrend.ForeColor = clrButtonDefaultFore

            btnPumps.BackColor = clrButtonDefaultBack
            btnPumps.ForeColor = clrButtonDefaultFore

            btnAlarm.BackColor = clrButtonDefaultBack
            btnAlarm.ForeColor = clrButtonDefaultFore

            btnSetup.BackColor = clrButtonDefaultBack
            btnSetup.ForeColor = clrButtonDefaultFore

            btnSteril.BackColor = clrButtonDefaultBack
            btnSteril.ForeColor = clrButtonDefaultFore

            Dim t As Formcolor
            Dim s As Form
            ' Case 0 builds the summary form, or the synoptic form when SynopticOn is set; unit
            ' type 2 uses a different synoptic class. In both cases the Main button then names the
            ' other view, which a second press of Main switches to.
            Select Case iScrn
                Case 0  'Main
                    If Not SynopticOn(UnitNumber) Then
                        t = New Formcolor
                        t.MdiParent = Me
                        t.Visible = False
                        t.Show()
                        CurrentForm = t
                        stemp = RM.Rs("SUMSC")
                        btnMain.BackColor = clrButtonSelectBack
                        btnMain.ForeColor = clrButtonSelectFore

                        picScrLbl.Image = picSummary.Image
                        SetMainButtonText(True)
                        btnMain.Select()
                    Else
                        If UnitIni(UnitNumber).UnitType = 2 Then
                            s = New BF510Synoptic
                        Else
                            s = New frmSynoptic
                        End If
                        s.MdiParent = Me
                        s.Visible = False
                        s.Show()
                        CurrentForm = s
                        stemp = RM.Rs("SYN")
                        btnMain.BackColor = clrButtonSelectBack
                        btnMain.ForeColor = clrButtonSelectFore
                        picScrLbl.Image = picSynoptic.Image
                        SetMainButtonText(False)
                        btnMain.Select()
                    End If

                Case 1  'Calibrate
                    ' Screens 1–6 need an active controller. These checks come after the old form
                    ' was closed and CurrentScreen updated. An early exit therefore leaves no
                    ' child form and keeps the previous title.
                    If Not objController(UnitNumber).Active Then Exit Sub
                    Dim t1 As frmCalib
                    t1 = New frmCalib
                    t1.MdiParent = Me
                    t1.Visible = False
                    t1.UnitNumber(UnitNumber)
                    t1.Show()
                    CurrentForm = t1
                    stemp = RM.Rs("CALS")
                    btnCal.BackColor = clrButtonSelectBack
                    btnCal.ForeColor = clrButtonSelectFore

                Case 2  'Cascade
                    If Not objController(UnitNumber).Active Then Exit Sub
                    Dim t2 As frmCasc1
                    t2 = New frmCasc1
                    t2.MdiParent = Me
                    t2.Visible = False
                    t2.Show()
                    CurrentForm = t2
                    stemp = RM.Rs("CASCS")
                    btnCasc.BackColor = clrButtonSelectBack
                    btnCasc.ForeColor = clrButtonSelectFore

                Case 3  'Trend
                    If Not objController(UnitNumber).Active Then Exit Sub
                    Dim t3 As frmTrend
                    t3 = New frmTrend
                    t3.MdiParent = Me
                    t3.UnitNumber = UnitNumber
                    ' The trend form is created and given its unit before the logger check;
                    ' without a logger it is never shown.
                    If gobjLogger Is Nothing Then
                        MsgBox("Cannot show a trend form until a datalogger is started.")
                        Exit Sub
                    End If
                    t3.Logger = gobjLogger
                    t3.Show()
                    CurrentForm = t3
                    stemp = RM.Rs("TRENDS")
                    btnTrend.BackColor = clrButtonSelectBack
                    btnTrend.ForeColor = clrButtonSelectFore

                Case 4  'Pumps
                    If Not objController(UnitNumber).Active Then Exit Sub
                    Dim t4 As frmPump
                    t4 = New frmPump
                    t4.MdiParent = Me
                    t4.UnitNumber = UnitNumber
                    t4.Visible = False
                    t4.Show()
                    CurrentForm = t4
                    stemp = RM.Rs("PUMPS")
                    btnPumps.BackColor = clrButtonSelectBack
                    btnPumps.ForeColor = clrButtonSelectFore

                Case 5  'Alarms
                    If Not objController(UnitNumber).Active Then Exit Sub
                    Dim T5 As FrmAlarmMain
                    T5 = New FrmAlarmMain
                    T5.MdiParent = Me
                    T5.Visible = False
                    T5.UnitNumber = UnitNumber
                    T5.Show()
                    CurrentForm = T5
                    stemp = RM.Rs("ALSUM")

                    btnAlarm.BackColor = clrButtonSelectBack
                    btnAlarm.ForeColor = clrButtonSelectFore

                Case 6  'Sterilize
                    If Not objController(UnitNumber).Active Then Exit Sub
                    ' Sterilization is offered only for unit types 1 and 2, the same types for
                    ' which ConfigureMainButtons shows btnSteril.
                    If UnitIni(UnitNumber).UnitType <> 1 And UnitIni(UnitNumber).UnitType <> 2 Then Exit Sub
                    Dim t6 As frmSterilize
                    t6 = New frmSterilize
                    t6.MdiParent = Me
                    t6.Visible = False
                    t6.UnitNumber = UnitNumber
                    t6.Show()
                    CurrentForm = t6
                    stemp = RM.Rs("STERS")
                    btnSteril.BackColor = clrButtonSelectBack
                    btnSteril.ForeColor = clrButtonSelectFore
                ' Screen 7, and any number not listed such as 9 from btnSystem_Click, creates no
                ' form. The title becomes empty, or just the locked suffix.
                Case 7
                Case 8  'Setup
                    Dim t7 As frmTabSetup
                    t7 = New frmTabSetup
                    t7.MdiParent = Me
                    t7.Visible = False
                    t7.Show()
                    CurrentForm = t7
                    stemp = RM.Rs("SETUPS")
                    btnSetup.BackColor = clrButtonSelectBack
                    btnSetup.ForeColor = clrButtonSelectFore
            End Select

            If objController(UnitNumber).OITLocked Then
                stemp = stemp & " - OIT Locked"
            End If

            ChangeScreenDisp(stemp)


        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR:MainMDI-ChangeScreen")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Writes the shared message line, always in red; an empty string clears it. It carries the
    ''' alarm rotation, the communications lost/restored notices and the power-restored notice.
    ''' </summary>
    Public Sub ChangeErrorMsg(ByVal sdesc As String)
        Try
            P2LabelErrMsg.Text = sdesc
            P2LabelErrMsg.ForeColor = Color.Red
        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR:MainMDI-ChangeErrorMsg")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try

    End Sub
    ''' <summary>
    ''' Runs after the constructor has opened the bus. It binds the four controllers and their 32
    ''' loops into objController and goLoops, creates the single sequencer for unit 0, selects the
    ''' first active unit and sets up security. Timer1 is enabled only at the very end, so the
    ''' one-second updates never see a half-built form.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            Dim k As Integer
            Dim m As Integer
            Dim j As Integer
            Dim iTemp As Integer

            m = 0
            j = 0
            k = 0

            ' Fixed 800 × 600 at the screen origin. btnSec_LostFocus compares screen mouse
            ' coordinates with control positions and depends on this placement.
            Top = 0
            Left = 0
            Width = 800
            Height = 600

            'set control bus status to not scanning
            iTemp = 0

            ' ControllerStatus per unit: 0 means never seen active, 1 communicating, and 2 lost
            ' after having been active. UpdateControllerStatus moves units between these values.
            Do While iTemp <= 3
                ControllerStatus(iTemp) = 0
                iTemp += 1
            Loop

            ' Icons are loaded before any screen copies picSummary, picSynoptic or picGauge into
            ' picScrLbl or the Main button.
            LoadIcons()

            ' UnitNumber starts at 0 so the status update below has a valid index. ChangeUnit then
            ' moves it to the first active unit.
            UnitNumber = 0

            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.INFO, clsQUAVOVEXEventLogger.LogTargets.FILE, "frmMain Load")

            j = Screen.PrimaryScreen.Bounds.Height
            k = Screen.PrimaryScreen.Bounds.Width

            Try
                If objControlBus IsNot Nothing Then
                    ' A status text of "Inactive" means no usable bus, and objController is not
                    ' filled here.
                    If objControlBus.Status = "Inactive" Then
                        MsgBox("NO ControlBus Active", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR-Main Form Load")
                    Else
                        For iTemp = 0 To 3
                            objController(iTemp) = objControlBus.Controllers(iTemp)

                            If objController(iTemp) IsNot Nothing Then
                                objController(iTemp).MainVersion = "Revision BF510 Rev 02.02.0006"
                                objController(iTemp).UnitName = UnitIni(iTemp).UnitName
                            End If

                            For m = 0 To 31
                                ' goLoops(unit, loop) is filled from each controller's
                                ' Loops(0–31), so later code reaches every loop without going
                                ' through the bus.
                                goLoops(iTemp, m) = objController(iTemp).Loops(m)
                            Next m

                            If iTemp = 0 Then 'only one sequencer instance

                                ' For types 1 and 2, unit 0 gets the sequencer. The sterilization
                                ' sequence file is checked, and an XML configuration name is
                                ' chosen by type with the unit index appended. The sequencer is
                                ' then attached to the controller. PwrUpStart is called unless the
                                ' sequencer is already in phase FIL. The vessel light starts
                                ' switched off, with its icons and button colour to match.
                                If (UnitIni(iTemp).UnitType = 1 Or UnitIni(iTemp).UnitType = 2) Then

                                    CheckSterSeqFile(iTemp, False)

                                    Dim sFilePath As String
                                    If UnitIni(iTemp).UnitType = 1 Then
                                        sFilePath = ("D:\Active\415STERCFG" & CType(iTemp, String) & ".XML")
                                    Else
                                        sFilePath = ("D:\Active\510STERCFG" & CType(iTemp, String) & ".XML")
                                    End If

                                    gobjSeq(iTemp) = New clsSequencer(objController(iTemp), sFilePath)
                                    objController(iTemp).SeqCtrlr = gobjSeq(iTemp)
                                    If gobjSeq(iTemp).CurrentPhase <> clsSequencer.ContSeqPhase.FIL Then gobjSeq(iTemp).PwrUpStart()
                                    lblPState.Visible = True
                                    cmdVesselLight.Visible = True
                                    objController(iTemp).BF415VesselLight(UnitIni(0).UnitType) = False
                                    picLampON.Visible = False
                                    picLampOff.Visible = True
                                    cmdVesselLight.ForeColor = Color.Black
                                Else
                                    ' Other types hide the phase diagram and the vessel-light
                                    ' controls.
                                    lblPState.Visible = False
                                    cmdVesselLight.Visible = False
                                    picLampOff.Visible = False
                                    picLampON.Visible = False
                                End If
                            End If 'iTemp = 0
                        Next iTemp

                    End If
                Else
                    MsgBox("NO ControlBus Object", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR-Main Form Load")
                End If

            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR-Main Form Load")
                If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
            End Try


            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'load current form for first controller with running status
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

            UpdateControllerStatus()

            ' The first unit whose controller is active becomes the selected unit; if none is
            ' active, UnitNumber stays 0.
            For iTemp = 0 To 3
                If objController(iTemp) IsNot Nothing Then
                    If objController(iTemp).Active Then
                        ChangeUnit(iTemp)
                        Exit For
                    End If
                End If

            Next iTemp
            'hide wait form

            If frmSP IsNot Nothing Then
                ' The start-up wait form, if one was shown, is hidden and released now that the
                ' main screen is ready.
                frmSP.Hide()
                frmSP = Nothing
            End If

            Try
                ' Privilege levels are numbers where lower means more rights: 100 is used when
                ' nobody is logged on, most screen buttons need 20 or less, and Setup needs 10 or
                ' less. Any error while creating security is ignored.
                gSecurityObj = New clsSecurity
                If gSecurityObj IsNot Nothing Then
                    Dim g As clsUserInfo

                    g = gSecurityObj.CurrentUser

                    If g IsNot Nothing Then
                        CurrentPrivilegeLevel = g.PrivilegeLevel
                    Else
                        CurrentPrivilegeLevel = 100
                    End If

                    If gSecurityObj.Enabled Then btnSec.Visible = True

                End If

            Catch ex As Exception

            End Try


            ' The first screen is built before RestartTime is set, and Timer1 starts last.
            ChangeScreen(0)
            RestartTime = Now()

            ChangeErrorMsg("")
            Timer1.Enabled = True

        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR:MainMDI-Load")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally
        End Try


    End Sub

    ''' <summary>
    ''' Styles the title bar: the screen icon, the screen title (later written by ChangeScreenDisp),
    ''' the fixed centre text, and the mode label that ChangeOperMode updates each tick.
    ''' </summary>
    Private Sub SetupPanel1()
        Try
            Panel1.Top = 1
            Panel1.Left = 1
            Panel1.Width = 798
            Panel1.BackColor = clrTitleBack
            P1LabelForm.TextAlign = ContentAlignment.MiddleLeft
            P1LabelForm.Font = sFont
            P1LabelForm.ForeColor = clrTitleFore
            P1LabelForm.BackColor = clrTitleBack
            picScrLbl.BackColor = clrTitleBack
            picScrLbl.Image = picSummary.Image

            P1LabelForm.Text = RM.Rs("MAINS")
            P1LabelNBS.Text = "   Velrora"

            P1LabelNBS.TextAlign = ContentAlignment.MiddleCenter
            P1LabelNBS.Font = sFont
            P1LabelNBS.ForeColor = clrTitleFore
            P1LabelNBS.BackColor = clrTitleBack

            P1LabelMode.Text = RM.Rs("CELL")
            P1LabelMode.TextAlign = ContentAlignment.MiddleRight
            P1LabelMode.Font = sFont
            P1LabelMode.ForeColor = clrTitleFore
            P1LabelMode.BackColor = clrTitleBack

        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR:MainMDI-SetPanel1")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Styles the bottom bar: the red message line used by ChangeErrorMsg and the clock label that
    ''' GetTime fills every tick.
    ''' </summary>
    Private Sub SetupPanel2()
        Try
            Panel2.Left = 1
            Panel2.Width = 798
            Panel2.Height = 40
            Panel2.BackColor = clrTextDefaultBack

            P2LabelErrMsg.TextAlign = ContentAlignment.MiddleLeft
            P2LabelErrMsg.Font = sFont
            P2LabelErrMsg.ForeColor = Color.Red
            P2LabelErrMsg.BackColor = Color.White

            P2LabelTime.Text = ""
            P2LabelTime.BorderStyle = System.Windows.Forms.BorderStyle.None
            P2LabelTime.TextAlign = ContentAlignment.MiddleRight
            P2LabelTime.Font = sFont
            P2LabelTime.BackColor = clrTextDefaultBack
            P2LabelTime.ForeColor = clrTextDefaultFore

        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR:MainMDI-SetPanel2")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Gives all eight screen buttons the default colours and the shared font. ConfigureMainButtons
    ''' later sets their texts, widths and positions.
    ''' </summary>
    Private Sub SetupPanel3()
        Try
            Dim j As Integer = 0
            Dim iTemp As Integer = 0

            Panel3.Left = 2
            Panel3.Width = 796
            Panel3.BackColor = clrFormBack

            btnMain.ForeColor = Color.Black
            btnMain.BackColor = clrButtonDefaultBack
            btnMain.ForeColor = clrButtonDefaultFore
            btnMain.Font = sFont

            btnCal.ForeColor = Color.Black
            btnCal.BackColor = clrButtonDefaultBack
            btnCal.ForeColor = clrButtonDefaultFore
            btnCal.Font = sFont

            btnCasc.ForeColor = Color.Black
            btnCasc.BackColor = clrButtonDefaultBack
            btnCasc.ForeColor = clrButtonDefaultFore
            btnCasc.Font = sFont

            btnTrend.ForeColor = Color.Black
            btnTrend.BackColor = clrButtonDefaultBack
            btnTrend.ForeColor = clrButtonDefaultFore
            btnTrend.Font = sFont

            btnPumps.ForeColor = Color.Black
            btnPumps.BackColor = clrButtonDefaultBack
            btnPumps.ForeColor = clrButtonDefaultFore
            btnPumps.Font = sFont

            btnAlarm.ForeColor = Color.Black
            btnAlarm.BackColor = clrButtonDefaultBack
            btnAlarm.ForeColor = clrButtonDefaultFore
            btnAlarm.Font = sFont

            btnSetup.ForeColor = Color.Black
            btnSetup.BackColor = clrButtonDefaultBack
            btnSetup.ForeColor = clrButtonDefaultFore
            btnSetup.Font = sFont

            btnSteril.ForeColor = Color.Black
            btnSteril.BackColor = clrButtonDefaultBack
            btnSteril.ForeColor = clrButtonDefaultFore
            btnSteril.Font = sFont

        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR:MainMDI-SetPanel3")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Lays out the bottom button row for the selected unit. With sterilization (types 1 and 2)
    ''' there are 8 buttons of width 98, otherwise 7 of width 112. Button n, counted from 0, sits at
    ''' 2 + n × (width + 1). Example with 8: Setup is n = 7 at 2 + 7 × 99 = 695 and ends at 793,
    ''' inside the 796-pixel panel. With 7 buttons it is n = 6 at 2 + 6 × 113 = 680. Sterilize, when
    ''' shown, sits just before Setup.
    ''' </summary>
    Public Sub ConfigureMainButtons()
        Try
            Dim t7 As Integer
            Dim t8 As Integer

            Dim iTemp As Integer
            t8 = 0
            iTemp = 0

            ' On the main screen the Main button offers the other view; elsewhere it names the
            ' view Main will return to.
            If CurrentScreen = 0 Then
                SetMainButtonText(Not SynopticOn(UnitNumber))
            Else
                SetMainButtonText(SynopticOn(UnitNumber))
            End If

            btnCal.Text = RM.Rs("CAL")
            btnCasc.Text = RM.Rs("CASC")
            btnTrend.Text = RM.Rs("TREND")
            btnPumps.Text = RM.Rs("PUMP")
            btnAlarm.Text = RM.Rs("ALM")
            btnSetup.Text = RM.Rs("SETUP")
            btnSteril.Text = RM.Rs("STER")

            If (UnitIni(UnitNumber).UnitType = 1 Or UnitIni(UnitNumber).UnitType = 2) Then
                btnSteril.Visible = True
                iTemp = 8
                t7 = 98
            Else
                btnSteril.Visible = False
                iTemp = 7
                t7 = 112
            End If

            btnMain.Left = CType(2 + (t8 * (t7 + 1)), Integer)
            btnMain.Width = CType(t7, Integer)
            t8 += 1
            btnCal.Left = CType(2 + (t8 * (t7 + 1)), Integer)
            btnCal.Width = CType(t7, Integer)
            t8 += 1
            btnCasc.Left = CType(2 + (t8 * (t7 + 1)), Integer)
            btnCasc.Width = CType(t7, Integer)
            t8 += 1
            btnTrend.Left = CType(2 + (t8 * (t7 + 1)), Integer)
            btnTrend.Width = CType(t7, Integer)
            t8 += 1
            btnPumps.Left = CType(2 + (t8 * (t7 + 1)), Integer)
            btnPumps.Width = CType(t7, Integer)
            t8 += 1
            btnAlarm.Left = CType(2 + (t8 * (t7 + 1)), Integer)
            btnAlarm.Width = CType(t7, Integer)
            t8 += 1

            If iTemp > 7 Then
                btnSteril.Left = CType(2 + (t8 * (t7 + 1)), Integer)
                btnSteril.Width = CType(t7, Integer)
                t8 += 1
            End If

            btnSetup.Left = CType(2 + (t8 * (t7 + 1)), Integer)
            btnSetup.Width = CType(t7, Integer)

        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR:MainMDI-ConfigureMainButtons")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' All four unit buttons start hidden. MainUpdate1 shows a button once its controller is
    ''' active, or after its communications are lost.
    ''' </summary>
    Public Sub SetupPanel5()
        Try
            Dim t4 As Boolean = False
            Dim t5 As Integer = 0
            Dim t6 As Integer = 0
            Dim t7 As Integer = 0
            Dim iTemp As Integer = 0
            Dim t8 As Integer = 0

            Panel5.BackColor = clrFormBack
            btnUnit1.Visible = False
            btnUnit1.TextAlign = ContentAlignment.MiddleCenter
            btnUnit1.BackColor = clrButtonDefaultBack
            btnUnit1.ForeColor = clrButtonDefaultFore
            btnUnit1.Font = sFont
            btnUnit1.Text = UnitIni(0).UnitName

            btnUnit2.Visible = False
            btnUnit2.TextAlign = ContentAlignment.MiddleCenter
            btnUnit2.BackColor = clrButtonDefaultBack
            btnUnit2.ForeColor = clrButtonDefaultFore
            btnUnit2.Font = sFont
            btnUnit2.Text = UnitIni(1).UnitName

            btnUnit3.Visible = False
            btnUnit3.TextAlign = ContentAlignment.MiddleCenter
            btnUnit3.BackColor = clrButtonDefaultBack
            btnUnit3.ForeColor = clrButtonDefaultFore
            btnUnit3.Font = sFont
            btnUnit3.Text = UnitIni(2).UnitName

            btnUnit4.Visible = False
            btnUnit4.TextAlign = ContentAlignment.MiddleCenter
            btnUnit4.BackColor = clrButtonDefaultBack
            btnUnit4.ForeColor = clrButtonDefaultFore
            btnUnit4.Font = sFont
            btnUnit4.Text = UnitIni(3).UnitName

        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR:MainMDI-SetPanel5")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    Public Sub ChangeScreenDisp(ByVal stemp As String)
        Try
            P1LabelForm.Text = stemp
        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR:MainMDI-ChgScreenDisp")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Uses the invariant culture so month names do not follow the system language: day,
    ''' three-letter month, year, then 24-hour hours and minutes. It is called every tick.
    ''' </summary>
    Private Sub GetTime()
        Try
            Dim dtime As Date = Date.Now
            Dim stemp3 As String
            stemp3 = dtime.ToString("dd MMM yyyy   HH:mm", System.Globalization.DateTimeFormatInfo.InvariantInfo)
            P2LabelTime.Text = stemp3
        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR:MainMDI-GetTime")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub


    ''' <summary>
    ''' Stops Timer1 first so no tick touches objects being released. It then disposes the data
    ''' logger, deactivates and drops every loop, drops the controllers and disposes the bus.
    ''' iSection records the last stage reached and is shown in the error box. EndProgram sits
    ''' outside the Try, so it runs whether or not a stage fails.
    ''' </summary>
    Private Sub frmMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim iSection As Integer = 0
        Try
            Dim j, i As Integer

            j = 0
            i = 0

            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.INFO, clsQUAVOVEXEventLogger.LogTargets.FILE, "frmMain Closing")

            If Timer1.Enabled Then Timer1.Enabled = False

            iSection = 10
            If gobjLogger IsNot Nothing Then
                gobjLogger.Dispose()
                gobjLogger = Nothing
            End If

            iSection = 2
            For i = 0 To 3
                For j = 0 To 31
                    If goLoops(i, j) IsNot Nothing Then
                        goLoops(i, j).Active = False
                        goLoops(i, j) = Nothing
                    End If
                Next j
            Next i

            iSection = 3

            iSection = 4
            For i = 0 To 3
                If objController(i) IsNot Nothing Then

                    objController(i) = Nothing
                End If
            Next i

            iSection = 5
            If objControlBus IsNot Nothing Then
                objControlBus.Dispose()
                objControlBus = Nothing
            End If


            iSection = 6

        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.CrLf & iSection & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR:MainMDI-Closing")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally
        End Try

        EndProgram()
    End Sub

    ''' <summary>
    ''' Selects unit iTemp and restores the screen last used for it from gCurrentScreen. The open
    ''' form is either kept and told the new unit through ChangeUnitUpdate, or replaced. Afterwards
    ''' the mode label, the lock-dependent buttons and the button row are refreshed for the new
    ''' unit.
    ''' </summary>
    Public Sub ChangeUnit(ByVal iTemp As Integer)

        Try
            Dim i As Integer
            Dim iTemp2 As Integer

            LogOffTimer = 0

            i = 0
            iTemp2 = UnitNumber

            ' Screen 10 is swapped for Setup before the unit changes.
            If CurrentScreen = 10 Then
                picScrLbl.Image = btnSetup.Image
                ChangeScreen(8)
            End If

            UnitNumber = iTemp

            ' A locked new unit always gets the main screen, and leaving a locked unit only resets
            ' state through ChangeScreen(−1). Both exits skip ChangeOperMode and
            ' ConfigureMainButtons here. MainUpdate1 calls ChangeOperMode on the next tick.
            If objController(UnitNumber).OITLocked Then
                ChangeScreen(0)
                Exit Sub
            End If

            If objController(iTemp2).OITLocked Then
                ChangeScreen(-1)
                Exit Sub
            End If

            ' Values from 32 up encode a gauge: CallGauge stores loop + 32, so 37 reopens the
            ' gauge for loop 5.
            If gCurrentScreen(UnitNumber) >= 32 Then
                CallGauge(gCurrentScreen(UnitNumber) - 32)
            ElseIf gCurrentScreen(UnitNumber) = 0 Then
                ' If both units use the same main view, the open form is kept and told the new
                ' unit. Otherwise the new unit's SynopticOn is flipped first, because
                ' ChangeScreen(0) on the main screen flips it back for an active unit. Example:
                ' unit 0 on summary, unit 1 saved as synoptic. The flag flips to False,
                ' ChangeScreen toggles it to True, and the synoptic is built.
                If CurrentScreen = 0 And SynopticOn(UnitNumber) = SynopticOn(iTemp2) Then
                    CurrentForm.ChangeUnitUpdate(iTemp)
                Else
                    If CurrentScreen = 0 Then
                        SynopticOn(UnitNumber) = Not SynopticOn(UnitNumber)
                    End If
                    ChangeScreen(0)
                End If

            Else
                ' On other screens the form is rebuilt only when the new unit's saved screen
                ' differs from the one shown.
                If gCurrentScreen(UnitNumber) <> CurrentScreen Then
                    ChangeScreen(gCurrentScreen(UnitNumber))
                Else
                    If CurrentForm IsNot Nothing Then
                        CurrentForm.ChangeUnitUpdate(iTemp)
                    End If
                End If

            End If

            ChangeOperMode(UnitNumber)

            ConfigureMainButtons()

        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR:MainMDI-ChangeUnit")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub


    ''' <summary>
    ''' Shows diagnostic values of unit 0's loop 9 and controller 0's gas mix period; the designer
    ''' keeps this button hidden.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Try
            Dim j As Integer = 9
            MsgBox(goLoops(0, j).LpName & ControlChars.CrLf &
            "LPNumber = " & goLoops(0, j).LpNumber & ControlChars.CrLf &
            "Active = " & goLoops(0, j).Active & ControlChars.CrLf &
            "PV = " & goLoops(0, j).CurrValue & ControlChars.CrLf &
            "Setpthilim   = " & goLoops(0, j).SPHighLimit & ControlChars.CrLf &
            "Setptlowlim  = " & goLoops(0, j).SPLowLimit & ControlChars.CrLf &
            "Setpt  = " & goLoops(0, j).SetPoint & ControlChars.CrLf &
            "P Gain = " & goLoops(0, j).PGain & ControlChars.CrLf &
            "I Gain = " & goLoops(0, j).IGain & ControlChars.CrLf &
            "D Gain = " & goLoops(0, j).DGain & ControlChars.CrLf &
            "InputDevice = " & goLoops(0, j).InputDevice & ControlChars.CrLf &
            "InputModule = " & goLoops(0, j).InputModule & ControlChars.CrLf &
            "InputType = " & goLoops(0, j).InputType & ControlChars.CrLf &
            "mAmp0To20 = " & goLoops(0, j).mAmp0To20 & ControlChars.CrLf &
            "LoopType = " & goLoops(0, j).LoopType & ControlChars.CrLf &
            "Norm Const = " & goLoops(0, j).NormConst & ControlChars.CrLf &
            "PWM Period = " & goLoops(0, j).PWMPeriod & ControlChars.CrLf &
            "InputOffset = " & goLoops(0, j).InputOffset & ControlChars.CrLf &
            "OutputDeviceA = " & goLoops(0, j).OutputADevice & ControlChars.CrLf &
            "OutputModule = " & goLoops(0, j).OutputModuleA & ControlChars.CrLf &
            "OutputType = " & goLoops(0, j).OutputTypeA & ControlChars.CrLf &
            "OutputAction = " & goLoops(0, j).OutputAction & ControlChars.CrLf &
            "Control Mode = " & goLoops(0, j).ControlMode & ControlChars.CrLf &
            "CalGain    = " & goLoops(0, j).CalSpanGain & ControlChars.CrLf &
            "ZeroStd    = " & goLoops(0, j).ZeroStandard & ControlChars.CrLf &
            "Sensitivity= " & goLoops(0, j).Sensitivity & ControlChars.CrLf &
            "Raw Input  = " & goLoops(0, j).RawInput & ControlChars.CrLf &
            ControlChars.CrLf & "Gas Mix Period" & objController(0).GasMixPeriod)

        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR:MainMDI-Button1")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' The once-per-second refresh, skipped while UpdateDelay is positive. It re-applies mode and
    ''' lock state, refreshes unit names and controller status, and recolours the unit buttons. It
    ''' also accumulates pump flow totals and evaluates alarms. Every fifth call it puts the next
    ''' active alarm on the message line. An exception disables Timer1, which stops all periodic
    ''' updates until something enables it again.
    ''' </summary>
    Private Sub MainUpdate1()

        Dim bTemp1 As Boolean
        Dim stemp3 As String
        Dim iIndex As Integer = 0
        Dim j As Integer = 0
        Dim k As Integer = 0
        Dim dt As Date = Now
        Dim fTempFlow As Double = 0
        Dim Cnt As Integer = 0

        Try
            Dim m, i, p, iMod As Integer
            Dim t2 As Button

            ' Called every tick, so a lock or mode change on the controller reaches the screen
            ' within about a second.
            ChangeOperMode(UnitNumber)

            If gSecurityObj IsNot Nothing Then
                btnSec.Visible = gSecurityObj.Enabled
            End If

            btnUnit1.Text = UnitIni(0).UnitName
            btnUnit2.Text = UnitIni(1).UnitName
            btnUnit3.Text = UnitIni(2).UnitName
            btnUnit4.Text = UnitIni(3).UnitName


            ' Must run before the button colouring below, which reads Active and ControllerStatus.
            UpdateControllerStatus()


            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' UNIT BUTTON CONFIGURATION
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            i = 0
            Do While i <= 3
                ' When unit 0 is type 1 or 2, the panel works as a single-unit panel. Unit buttons
                ' 2–4 are hidden here, but the per-unit check below shows any of them again whose
                ' controller is active. The phase diagram is repainted each tick and UpdatePrime
                ' is called.
                If i = 0 Then
                    t2 = btnUnit1
                    If UnitIni(0).UnitType = 1 Or UnitIni(0).UnitType = 2 Then
                        lblPState.Visible = True
                        cmdVesselLight.Visible = True
                        btnUnit2.Visible = False
                        btnUnit3.Visible = False
                        btnUnit4.Visible = False
                        lblPState.Refresh()
                        UpdatePrime()
                    Else
                        lblPState.Visible = False
                        cmdVesselLight.Visible = False
                        picLampON.Visible = False
                        picLampOff.Visible = False
                    End If
                ElseIf i = 1 Then
                    t2 = btnUnit2
                ElseIf i = 2 Then
                    t2 = btnUnit3
                Else
                    t2 = btnUnit4
                End If
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                ' Configure Main buttons and set flashing to new unit alarm
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                If objController(i).Active Then
                    ' NewAlarm is set by the first active loop with an unacknowledged alarm. The
                    ' selected unit normally shows the select colour and other units the default
                    ' colour. Both switch to alarm colours (clrcmdOffBack for the selected unit,
                    ' dark red for the others) when NewAlarm is set or RestartTime holds a value.
                    Dim NewAlarm As Boolean
                    NewAlarm = False
                    For cnt = 0 To 31
                        If goLoops(i, cnt).Active And gAlmActive(i, cnt).UnAckAlarm Then
                            NewAlarm = True
                            Exit For
                        End If
                    Next cnt
                    t2.Visible = True
                    t2.ForeColor = clrButtonSelectFore
                    If i = UnitNumber Then
                        If Not NewAlarm And RestartTime = Nothing Then
                            t2.BackColor = clrButtonSelectBack
                        Else
                            t2.BackColor = clrcmdOffBack
                        End If
                    Else
                        If Not NewAlarm And RestartTime = Nothing Then
                            t2.BackColor = clrButtonDefaultBack
                        Else
                            t2.BackColor = Color.DarkRed
                        End If
                    End If
                Else
                    ' An inactive selected unit forces the main screen on every tick unless Setup
                    ' is open. A unit that was active and lost communication (status 2) stays
                    ' visible in the off colour; one never seen active is hidden.
                    If UnitNumber = i And CurrentScreen <> 8 Then
                        ChangeScreen(0)
                    End If

                    If ControllerStatus(i) = 2 Then
                        t2.ForeColor = clrButtonSelectFore
                        t2.BackColor = clrcmdOffBack
                    Else
                        t2.Visible = False
                    End If

                End If

                i = i + 1
            Loop
            t2 = Nothing

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' LOOP PROCESSING STARTS HERE

            i = 0
            ' Flow totals are accumulated for every active loop of active units, except the unit
            ' whose index is held in bNewCfgUnit.
            Do While i <= 3
                If bNewCfgUnit = i Then
                    ' Do Nothing
                ElseIf objController(i).Active Then
                    For m = 0 To 31
                        If goLoops(i, m).Active Then PumpCalcTotalFlowRate(i, m)
                    Next m
                End If
                i = i + 1
            Loop

            ' Alarms for all four units are evaluated before the message rotation reads
            ' gAlmActive.
            For i = 0 To 3
                TestAlarm(i)
            Next i

            'cycle through the active alarms of all units and show one of them in the message line
            m = 0
            LastAlmCnt += 1
            If LastAlmCnt >= 5 Then      '1 seconds cnt * 5 = 5 seconds
                LastAlmCnt = 0
                ' The rotation search starts at the slot after LastAlmLoop in unit LastAlmUnit.
                ' Each unit has 33 slots: loops 0–31, plus slot 32 for hardware modules. Up to
                ' four passes of 33 steps are made, enough to visit all 4 × 33 slots, and the
                ' search stops after a pass that found a message. The unit index carries over
                ' between passes, while j restarts from LastAlmLoop at the start of each pass.
                stemp3 = ""
                i = LastAlmUnit
                Do
                    j = LastAlmLoop
                    For p = 0 To 32
                        j = j + 1
                        ' Reaching slot 32 checks the unit's 8 hardware modules. Each module in
                        ' alarm and not acknowledged overwrites the message, so the last one found
                        ' is kept; the cursor moves to slot 32 but the search goes on. The index
                        ' then wraps to loop 0 of the next unit, with unit 3 followed by unit 0.
                        ' Example: a cursor at unit 3, loop 31 gives j = 32, so unit 3's modules
                        ' are checked and then unit 0's loop 0 is tested.
                        If j >= 32 Then
                            j = 32
                            For iMod = 0 To 7
                                If gHdwModuleAlarm(i, iMod) And Not gHdwModuleAlmAck(i, iMod) Then
                                    stemp3 = "Unit " & CType(i + 1, String) & ", " & objController(i).HdwModules(iMod).ModuleName & " not Active."
                                    LastAlmUnit = i
                                    LastAlmLoop = j
                                End If 'Not gHdwModuleAlarm
                            Next iMod
                        End If

                        If j > 31 Then
                            j = 0
                            i += 1
                            If i > 3 Then i -= 4
                        End If

                        ' The states are tested in a fixed order: ABHiState, ABLoState, DvHiState,
                        ' DvLoState, then CommState. Each one matches when it equals 16. The first
                        ' match supplies the message, moves the cursor to this slot and ends the
                        ' pass.
                        bTemp1 = False
                        If gAlmActive(i, j).ABHiState = 16 Then
                            stemp3 = "Unit " & CStr(i + 1) & ", " & goLoops(i, j).LpName & " --- " & RM.Rs("AAH")
                            LastAlmUnit = i
                            LastAlmLoop = j
                            bTemp1 = True
                        ElseIf gAlmActive(i, j).ABLoState = 16 Then
                            stemp3 = "Unit " & CStr(i + 1) & ", " & goLoops(i, j).LpName & " --- " & RM.Rs("AAL")
                            LastAlmUnit = i
                            LastAlmLoop = j
                            bTemp1 = True
                        ElseIf gAlmActive(i, j).DvHiState = 16 Then
                            stemp3 = "Unit " & CStr(i + 1) & ", " & goLoops(i, j).LpName & " --- " & RM.Rs("ADH")
                            LastAlmUnit = i
                            LastAlmLoop = j
                            bTemp1 = True
                        ElseIf gAlmActive(i, j).DvLoState = 16 Then
                            stemp3 = "Unit " & CStr(i + 1) & ", " & goLoops(i, j).LpName & " --- " & RM.Rs("ADL")
                            LastAlmUnit = i
                            LastAlmLoop = j
                            bTemp1 = True
                        ElseIf gAlmActive(i, j).CommState = 16 Then
                            stemp3 = "Unit " & CStr(i + 1) & ", " & goLoops(i, j).LpName & " --- " & RM.Rs("ACM")
                            LastAlmUnit = i
                            LastAlmLoop = j
                            bTemp1 = True
                        End If

                        If bTemp1 Then Exit For
                        If j = 32 And p = 32 Then
                            i += 1
                            If i > 3 Then i -= 4
                        End If
                    Next p
                    m += 1
                Loop Until m >= 4 Or stemp3 <> ""


                ' The power-restored notice appears only when no alarm or module message was
                ' found. Otherwise an empty result clears the line.
                If stemp3 = "" And RestartTime <> Nothing Then
                    stemp3 = "Power Restored " & RestartTime.ToString("dd MMM yyyy   HH:mm:ss", System.Globalization.DateTimeFormatInfo.InvariantInfo)
                End If

                ' On a single-unit panel the unit tag is cut by keeping the last Len − 7
                ' characters. Example: "Unit 1, pH --- X" becomes " pH --- X". Unit numbers are
                ' 1–4, so the cut always removes exactly "Unit n,".
                If Strings.Left(stemp3, 4) = "Unit" And (UnitIni(0).UnitType = 1 Or UnitIni(0).UnitType = 2) Then
                    stemp3 = Strings.Right(stemp3, Len(stemp3) - 7)
                End If
                MainForm.ChangeErrorMsg(stemp3)

            End If

        Catch ex As Exception
            Timer1.Enabled = False
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR:MainMDI-MainUpdate1")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub


    ''' <summary>
    ''' Sets the mode label and the controller's OperatingMode: 1 when the unit's ControlMode is
    ''' exactly "Fermentation", 0 for anything else. It also mirrors the controller's OIT lock:
    ''' while locked, every screen button except Main and Setup is disabled. UnitIni(...).OITLocked
    ''' remembers the last state seen, so the screen change and the saved setting happen only on a
    ''' transition.
    ''' </summary>
    Public Sub ChangeOperMode(ByVal iunit As Integer)
        Try
            If UnitIni(iunit).ControlMode <> "Fermentation" Then
                P1LabelMode.Text = RM.Rs("CELL")
                objController(iunit).OperatingMode = 0
            Else
                P1LabelMode.Text = RM.Rs("FERM")
                objController(iunit).OperatingMode = 1
            End If

            If objController(iunit).OITLocked Then
                btnAlarm.Enabled = False
                btnCal.Enabled = False
                btnCasc.Enabled = False
                btnTrend.Enabled = False
                btnPumps.Enabled = False
                btnSteril.Enabled = False

                ' On the change to locked, the value "1" is saved and the main screen forced, then
                ' the open form is refreshed for the selected unit.
                If UnitIni(iunit).OITLocked = 0 Then
                    UnitIni(iunit).OITLocked = 1
                    SaveControlIniValue(iunit, "OITLocked", "1")
                    ChangeScreen(0)
                    If CurrentForm IsNot Nothing Then
                        CurrentForm.ChangeUnitUpdate(UnitNumber)
                    End If
                End If
            Else
                btnAlarm.Enabled = True
                btnCal.Enabled = True
                btnCasc.Enabled = True
                btnTrend.Enabled = True
                btnPumps.Enabled = True
                btnSteril.Enabled = True

                ' With security on and nobody logged on, the buttons just enabled are disabled
                ' again through SetMainButtonEnable.
                If gSecurityObj IsNot Nothing Then
                    If gSecurityObj.Enabled And gSecurityObj.CurrentUser Is Nothing Then
                        SetMainButtonEnable(False)
                    End If
                End If
                ' On the change to unlocked, the value "0" is saved, the screen state is reset
                ' with ChangeScreen(−1), and the open form is refreshed.
                If UnitIni(iunit).OITLocked = 1 Then
                    UnitIni(iunit).OITLocked = 0
                    SaveControlIniValue(iunit, "OITLocked", "0")
                    ChangeScreen(-1)
                    If CurrentForm IsNot Nothing Then
                        CurrentForm.ChangeUnitUpdate(UnitNumber)
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR:MainMDI-ChangeOperatingMode")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally
        End Try

    End Sub

    Private Sub TimeLabel_Click()

    End Sub

    ''' <summary>
    ''' Writes UseMouse=1 under section Mouse of a test INI file through the Windows profile API;
    ''' the designer keeps this button hidden.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        Dim t1 As Long
        Dim stemp As String
        Dim stemp1 As String
        Dim stemp2 As String
        stemp = "C:\INITest.txt"
        stemp1 = "Mouse"
        stemp2 = "UseMouse"
        t1 = WritePrivateProfileString(stemp1, stemp2, "1", stemp)
    End Sub


    Private Sub Panel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs)

    End Sub


    ''''''''''''''''''''''''
    'TEST BUTTONS ON BF310
    '''''''''''''''''''''''
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        ' Assigns fixed test values to unit 0's loop 3; a value the loop rejects ends in the error
        ' box.
        Try
            goLoops(0, 3).LpName = CType(34, String)

            goLoops(0, 3).ControlMode = "Help"

        Catch ex As Exception
            MsgBox("Pat Send wrong data type")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        End Try

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        Try
            Dim i As Integer
            Dim j As Integer

            For i = 0 To 3
                If objController(i).Active Then
                    For j = 0 To 31
                        If Not goLoops(i, j).Active Then

                        End If
                    Next j
                End If
            Next i
        Catch ex As Exception
            MsgBox("Testing Controller Failed")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        End Try


    End Sub

    ''' <summary>
    ''' Reads the same INI key back into a four-character buffer and shows the count of characters
    ''' the profile API returned.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim l As Long
        Dim s2, s3 As String
        Dim v As Integer
        s3 = New String(" "c, 4)
        v = 5
        s2 = "C:\INITest.txt"
        Try
            l = GetPrivateProfileString("Mouse", "UseMouse", "", s3, v, s2)
            MsgBox(l)

        Catch ex As Exception
            MsgBox(ex.Message)
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        End Try

    End Sub
    'MAIN UPDATE TIMER
    Private Sub Timer1_Tick1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick


        ' Runs once per second (Interval 1000). The maintenance timeout, auto-logoff and
        ' vessel-light countdown run before TimerFlag is set. The clock, reference checks, SCADA
        ' housekeeping and MainUpdate1 run under the guard. TimerFlag is cleared on each early
        ' exit and at the end, whatever happened.
        Try
            If TimerFlag Then Exit Sub

            ''''''''''''''''' Maint Mode Timeout '''''''''''''''''''''''''''''''''''''''''''''
            If MaintModeTimer > 0 Then
                ' MaintModeTimer counts down in ticks. SetNormalMode is called on the tick that
                ' reaches 0, and never while the timer is already 0.
                MaintModeTimer -= 1
                If MaintModeTimer = 0 Then
                    SetNormalMode()
                End If
            End If

            ''''''''''''''''''''''''''Gui logoff '''''''''''''''''''''''''''''''''''''''''''
            If gLogOffTime > 0 Then
                ' LogOffTimer counts ticks since the last user action; ChangeScreen, ChangeUnit,
                ' the gauge calls and logon reset it. Passing gLogOffTime logs the user off, and a
                ' gLogOffTime of 0 turns this off.
                LogOffTimer += 1

                If LogOffTimer > gLogOffTime Then
                    LogOffTimer = 0
                    LogOff()
                End If
            End If

            ' While VesselLightTimer is 0 the light is switched off on every tick, so it stays on
            ' only for the 600 ticks (10 minutes) set by cmdVesselLight_Click. Example: switched
            ' on at 600, the count reaches 0 after 600 ticks, and that same tick turns the light
            ' off.
            If VesselLightTimer > 0 Then VesselLightTimer -= 1

            If VesselLightTimer = 0 Then
                objController(0).BF415VesselLight(UnitIni(0).UnitType) = False
                cmdVesselLight.ForeColor = Color.Black
                picLampON.Visible = False
                picLampOff.Visible = True
            End If

            TimerFlag = True

            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.INFO, clsQUAVOVEXEventLogger.LogTargets.FILE, "frmMain Timer Tick")

            GetTime()

            ' A missing bus or controller object ends the tick with a message before anything
            ' below reads them.
            If objControlBus Is Nothing Then
                MsgBox(" frmMain: Lost reference to control bus object.")
                TimerFlag = False
                Exit Sub
            Else
                Dim ctl As Integer
                For ctl = 0 To 3
                    If objControlBus.Controllers(ctl) Is Nothing Then
                        MsgBox(" frmMain: Lost reference to controller " & ctl & ".")
                        TimerFlag = False
                        Exit Sub
                    End If
                Next ctl
            End If


            ' Every 60 ticks, if the SCADA port reports inactive, its comm port is set again from
            ' MainIni; expired alarms are purged at the same time.
            ScadaTimeout -= 1
            If ScadaTimeout <= 0 Then
                ScadaTimeout = 60
                ScadaPortActive = objControlBus.Controllers(0).SCADAPortObj.SCADA_Active
                If ScadaPortActive = False Then objControlBus.Controllers(0).SCADAPortObj.SCADACommPort = MainIni.SCADACommPort
                PurgeExpiredAlarms()
            End If

            If UpdateDelay > 0 Then
                UpdateDelay -= 1
            Else
                MainUpdate1()
            End If

            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.INFO, clsQUAVOVEXEventLogger.LogTargets.FILE, "frmMain Timer Tick Exit")

        Catch ex As Exception
            MsgBox(ex.Message & ControlChars.CrLf & ControlChars.CrLf & ex.StackTrace, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR:MainMDI-Timer1")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally
        End Try

        TimerFlag = False
    End Sub

    Private Sub P2LabelTime_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P2LabelTime.Click

    End Sub
    Private Sub btnMain_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMain.Click

        picScrLbl.Image = btnMain.Image
        ChangeScreen(0)

    End Sub

    Private Sub btnCal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCal.Click
        ' Levels above 20 cannot open calibration. The same limit guards cascade, pumps, alarms
        ' and sterilize, Setup needs 10 or less, and Main and Trend have no check.
        If CurrentPrivilegeLevel > 20 Then Exit Sub
        picScrLbl.Image = btnCal.Image
        ChangeScreen(1)
    End Sub
    Private Sub btnCasc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCasc.Click
        If CurrentPrivilegeLevel > 20 Then Exit Sub
        picScrLbl.Image = btnCasc.Image
        ChangeScreen(2)
    End Sub
    Private Sub btnTrend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTrend.Click
        picScrLbl.Image = btnTrend.Image
        ChangeScreen(3)
    End Sub

    Private Sub btnPumps_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPumps.Click
        If CurrentPrivilegeLevel > 20 Then Exit Sub
        picScrLbl.Image = btnPumps.Image
        ChangeScreen(4)
    End Sub

    Private Sub btnAlarm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAlarm.Click
        If CurrentPrivilegeLevel > 20 Then Exit Sub
        picScrLbl.Image = btnAlarm.Image
        ChangeScreen(5)
    End Sub

    Private Sub btnSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetup.Click
        If CurrentPrivilegeLevel > 10 Then Exit Sub
        ' A locked unit shows the lock information dialog with the SCADA mode instead of opening
        ' Setup.
        If objController(UnitNumber).OITLocked Then  '@scada
            Dim f As New frmLockInfo
            f.SetLabel(objController(UnitNumber).SCADAPortObj.SCADAMode)
            f.ShowDialog()
            f.Dispose()

        Else
            picScrLbl.Image = btnSetup.Image
            ChangeScreen(8)
        End If
    End Sub

    Private Sub btnUnit1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnit1.Click
        ChangeUnit(0)

    End Sub
    Private Sub btnUnit2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnit2.Click
        ChangeUnit(1)

    End Sub
    Private Sub btnUnit3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnit3.Click
        ChangeUnit(2)

    End Sub
    Private Sub btnUnit4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnit4.Click
        ChangeUnit(3)

    End Sub
    Private Sub frmMain_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        'Activated is called each time a Form becomes active.  It is called after  
        'the GotFocus event.  The GotFocus event does not work here, when  
        'the form mdi is clicked or selected.
        If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.INFO, clsQUAVOVEXEventLogger.LogTargets.FILE, "frmMain Activated")

    End Sub
    Private Sub btnSystem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ChangeScreen(9)

    End Sub

    ''' <summary>
    ''' Updates each controller's state. For every active controller it fills NumTMFCs and TMFCRange
    ''' from the TMFCByte of hardware module 5 and sets AuxPhModule from module 6. It also refreshes
    ''' UnitType from the controller. bHasHdw is set as soon as any controller is active.
    ''' ControllerStatus is tracked, with lost/restored messages posted on each change.
    ''' </summary>
    Private Sub UpdateControllerStatus()
        Try
            Dim t2 As clsB310HdwModule
            Dim t3 As Byte
            Dim iTemp As Integer

            For iTemp = 0 To 3
                If objController(iTemp) IsNot Nothing Then
                    If objController(iTemp).Active Then
                        bHasHdw = True
                        If objController(iTemp) IsNot Nothing Then

                            t2 = objController(iTemp).HdwModules(5)
                            If t2 IsNot Nothing Then
                                If t2.Active Then
                                    t3 = t2.TMFCByte
                                    ' Decoding of TMFCByte: 0 and 15 mean none, and 4, 7 and 8 are
                                    ' special cases by unit type. Any other value gives a count of
                                    ' value \ 4 + 1 and a range chosen by value Mod 4 and unit
                                    ' type. Example: 6 gives 6 \ 4 + 1 = 2, and since 6 Mod 4 = 2
                                    ' the range is 25 for type 1, 32 for type 2, and 20 otherwise.
                                    ' Where no branch exists for the unit type, the earlier values
                                    ' stay.
                                    If t3 = 0 Or t3 = 15 Then
                                        UnitIni(iTemp).NumTMFCs = 0
                                        UnitIni(iTemp).TMFCRange = 0
                                    ElseIf t3 = 4 Then 'Yes - 1
                                        If UnitIni(iTemp).UnitType = 2 Then
                                            UnitIni(iTemp).NumTMFCs = 3
                                            UnitIni(iTemp).TMFCRange = 64
                                        ElseIf UnitIni(iTemp).UnitType = 0 Then
                                            UnitIni(iTemp).NumTMFCs = 4
                                            UnitIni(iTemp).TMFCRange = 0.5
                                        End If
                                    ElseIf t3 = 7 Then
                                        If UnitIni(iTemp).UnitType = 2 Then
                                            UnitIni(iTemp).NumTMFCs = 2
                                            UnitIni(iTemp).TMFCRange = 64
                                        End If
                                    ElseIf t3 = 8 Then
                                        If UnitIni(iTemp).UnitType = 2 Then
                                            UnitIni(iTemp).NumTMFCs = 1
                                            UnitIni(iTemp).TMFCRange = 64
                                        End If
                                    Else
                                        UnitIni(iTemp).NumTMFCs = CType((t3 \ 4) + 1, Integer)
                                        If t3 Mod 4 = 1 Then 'yes - 2
                                            If UnitIni(iTemp).UnitType = 0 Then
                                                UnitIni(iTemp).TMFCRange = 5
                                            ElseIf UnitIni(iTemp).UnitType = 2 Then
                                                UnitIni(iTemp).TMFCRange = 3
                                            End If
                                        ElseIf t3 Mod 4 = 2 Then 'Oxy then N2 
                                            If UnitIni(iTemp).UnitType = 1 Then
                                                UnitIni(iTemp).TMFCRange = 25
                                            ElseIf UnitIni(iTemp).UnitType = 2 Then
                                                UnitIni(iTemp).TMFCRange = 32
                                            Else
                                                UnitIni(iTemp).TMFCRange = 20
                                            End If
                                        Else 'CO2 
                                            ' Values with Mod 4 equal to 0 or 3 both land in this
                                            ' branch.
                                            If UnitIni(iTemp).UnitType = 2 Then
                                                UnitIni(iTemp).TMFCRange = 15
                                            Else
                                                UnitIni(iTemp).TMFCRange = 1 'CO2   
                                            End If
                                        End If
                                    End If
                                Else
                                    UnitIni(iTemp).NumTMFCs = 0
                                    UnitIni(iTemp).TMFCRange = 0
                                End If
                            Else
                                UnitIni(iTemp).NumTMFCs = 0
                                UnitIni(iTemp).TMFCRange = 0
                            End If
                        Else
                            UnitIni(iTemp).NumTMFCs = 0
                            UnitIni(iTemp).TMFCRange = 0
                        End If

                        ''''''
                        t2 = objController(iTemp).HdwModules(6)
                        If t2 IsNot Nothing Then
                            If t2.Active Then
                                UnitIni(iTemp).AuxPhModule = 1
                            Else
                                UnitIni(iTemp).AuxPhModule = 0
                            End If
                        Else
                            UnitIni(iTemp).AuxPhModule = 0
                        End If
                        UnitIni(iTemp).UnitType = objController(iTemp).UnitType
                        ''''''

                        If ControllerStatus(iTemp) <> 1 Then
                            ' controller is starting up
                            SendUnitIniToDLL(iTemp)
                            ' A unit just found, or back from status 2, gets its unit settings and
                            ' then all 32 loop records sent again before it is marked as
                            ' communicating.
                            Dim i As Integer
                            For i = 0 To 31
                                SendFileDBtoDLL(iTemp, i)
                            Next
                        End If

                        If ControllerStatus(iTemp) = 2 Then
                            ChangeErrorMsg("Communications Restored with Unit " & CType(iTemp + 1, String))
                        End If
                        ControllerStatus(iTemp) = 1

                    Else

                        ' Only a unit that was communicating moves to status 2 and gets a lost
                        ' message; a unit never seen active stays at 0 without a message.
                        If ControllerStatus(iTemp) = 1 Then
                            ControllerStatus(iTemp) = 2
                            ChangeErrorMsg("Communications Lost with Unit " & CType(iTemp + 1, String))

                        End If
                    End If
                Else
                    ' Called every tick through MainUpdate1, so this message repeats each second
                    ' while the object is missing.
                    MsgBox("Controller Object " & iTemp & " is nothing.")
                End If

            Next

        Catch ex As Exception
            MsgBox("Error in UpdateController Status.  " & ex.ToString)
        End Try
    End Sub

    Private Sub btnSteril_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSteril.Click
        If CurrentPrivilegeLevel > 20 Then Exit Sub
        picScrLbl.Image = btnSteril.Image
        ChangeScreen(6)

    End Sub

    ''' <summary>
    ''' KeyPreview is on, so the form sees keys first: Ctrl+A (character 1) shows the mouse pointer
    ''' and Ctrl+Z (character 26) hides it again.
    ''' </summary>
    Private Sub frmMain_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        Dim k As Integer
        Dim j As Char

        j = e.KeyChar
        k = Asc(j)
        If k = 1 Then
            Cursor.Show()

        ElseIf k = 26 Then
            Cursor.Hide()
        End If

    End Sub

    ''' <summary>
    ''' Toggles the vessel light of unit 0 only, indexed by unit 0's type. When the light reads on
    ''' afterwards, VesselLightTimer is set to 600 ticks for the automatic switch-off in
    ''' Timer1_Tick1. Focus then moves to btnUnit1.
    ''' </summary>
    Private Sub cmdVesselLight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdVesselLight.Click
        ''''''''''''''''''''''' Vessel Light  '''''''''''''''''''''''''''''''''''''''''''''
        Dim iVer As Integer
        iVer = UnitIni(0).UnitType
        If Not objController(0) Is Nothing Then
            objController(0).BF415VesselLight(iVer) = Not objController(0).BF415VesselLight(iVer)
            If objController(0).BF415VesselLight(iVer) Then
                picLampON.Visible = True
                picLampOff.Visible = False
                VesselLightTimer = 10 * 60
                cmdVesselLight.ForeColor = Color.LimeGreen
            Else
                picLampOff.Visible = True
                picLampON.Visible = False
                cmdVesselLight.ForeColor = Color.Black
            End If
            btnUnit1.Select() 'to avoid keyboard inputs
        End If

    End Sub

    Private Sub lblPState_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles lblPState.Paint
        ' label controls do not accept double buffering; other controls do.

        If UnitIni(0).UnitType = 0 Then Exit Sub

        ' Draws unit 0's sequencer phases as a diagram inside the label. There are three
        ' rectangles, CIP on the left, SIP in the centre and FIL on the right, with four sloped
        ' regions between them for B2R, PUS, R2B and FPU. The current phase's shape is filled with
        ' its colour and all others with white, then the outlines and the phase name at x 130 are
        ' drawn. FIL and SIP use fixed names, and other phases use the sequencer's own phase name.
        ' Without a sequencer, FIL is shown.
        Dim phaseNum As Integer
        Dim phaseName As String = Nothing

        If gobjSeq(0) IsNot Nothing Then
            phaseNum = gobjSeq(0).CurrentPhase
            phaseName = gobjSeq(0).Phase(phaseNum).Name
        Else
            phaseNum = clsSequencer.ContSeqPhase.FIL ' show whatever the default fermentation state sequence is
        End If

        If phaseNum = clsSequencer.ContSeqPhase.FIL Then
            phaseName = "Growth"
        ElseIf phaseNum = clsSequencer.ContSeqPhase.SIP Then
            phaseName = "Sterilize"
        End If
        ' Coordinates are label pixels. The regions fill x 20–50 and 75–105 between the
        ' rectangles, and their edges match the divider lines drawn below.
        Dim rect0 As New Rectangle(2, 22, 18, 11)
        Dim rectCip As Rectangle = rect0
        rect0 = New Rectangle(50, 1, 25, 32)
        Dim rectSIP As Rectangle = rect0
        rect0 = New Rectangle(106, 22, 18, 11)
        Dim rectFil As Rectangle = rect0

        Dim polyTop As New Drawing2D.GraphicsPath()
        polyTop.AddLine(20, 33, 35, 33)
        polyTop.AddLine(35, 33, 35, 11)
        polyTop.AddLine(35, 11, 20, 21)
        polyTop.CloseFigure()
        Dim regBottom As New Region(polyTop)

        Dim polyInter As New Drawing2D.GraphicsPath()
        polyInter.AddLine(35, 33, 50, 33)
        polyInter.AddLine(50, 33, 50, 1)
        polyInter.AddLine(50, 1, 35, 11)
        polyInter.CloseFigure()
        Dim regInter As New Region(polyInter)

        Dim polyBA As New Drawing2D.GraphicsPath()
        polyBA.AddLine(75, 33, 90, 33)
        polyBA.AddLine(90, 33, 90, 11)
        polyBA.AddLine(90, 11, 75, 1)
        polyBA.CloseFigure()
        Dim regBioAge As New Region(polyBA)

        Dim polyAgit As New Drawing2D.GraphicsPath()
        polyAgit.AddLine(90, 33, 105, 33)
        polyAgit.AddLine(105, 33, 105, 21)
        polyAgit.AddLine(105, 21, 90, 11)
        polyAgit.CloseFigure()
        Dim regAgit As New Region(polyAgit)

        Dim g As Graphics = e.Graphics
        Dim penBox As New Pen(Color.Black)
        Dim brushWhite As New SolidBrush(Color.White)
        Dim BrushState As Brush
        Select Case phaseNum
            Case clsSequencer.ContSeqPhase.FIL ' fill
                BrushState = New SolidBrush(Color.LimeGreen)
            Case clsSequencer.ContSeqPhase.CIP ' cip
                BrushState = New SolidBrush(Color.DarkViolet)
            Case clsSequencer.ContSeqPhase.B2R, clsSequencer.ContSeqPhase.PUS ' purge after cip and setup for setup
                BrushState = New SolidBrush(Color.DarkOrange)
            Case clsSequencer.ContSeqPhase.SIP ' sterilize
                BrushState = New SolidBrush(Color.Red)
            Case clsSequencer.ContSeqPhase.R2B, clsSequencer.ContSeqPhase.FPU ' purge after gassing then fill
                BrushState = New SolidBrush(Color.MediumBlue)
            Case Else
                BrushState = New SolidBrush(Color.DarkGray)
        End Select
        Dim fnt As New Font("Arial", 18, FontStyle.Bold)

        If phaseNum = clsSequencer.ContSeqPhase.FIL Then
            g.FillRectangle(BrushState, rectFil)
        Else
            g.FillRectangle(brushWhite, rectFil)
        End If
        If phaseNum = clsSequencer.ContSeqPhase.CIP Then
            g.FillRectangle(BrushState, rectCip)
        Else
            g.FillRectangle(brushWhite, rectCip)
        End If
        If phaseNum = clsSequencer.ContSeqPhase.SIP Then
            g.FillRectangle(BrushState, rectSIP)
        Else
            g.FillRectangle(brushWhite, rectSIP)
        End If
        If phaseNum = clsSequencer.ContSeqPhase.B2R Then
            g.FillRegion(BrushState, regBottom)
        Else
            g.FillRegion(brushWhite, regBottom)
        End If
        If phaseNum = clsSequencer.ContSeqPhase.PUS Then
            g.FillRegion(BrushState, regInter)
        Else
            g.FillRegion(brushWhite, regInter)
        End If
        If phaseNum = clsSequencer.ContSeqPhase.R2B Then
            g.FillRegion(BrushState, regBioAge)
        Else
            g.FillRegion(brushWhite, regBioAge)
        End If
        If phaseNum = clsSequencer.ContSeqPhase.FPU Then
            g.FillRegion(BrushState, regAgit)
        Else
            g.FillRegion(brushWhite, regAgit)
        End If

        ' Outlines go on top of the fills, and the phase name is written in the current phase's
        ' colour.
        g.DrawLine(penBox, 2, 33, 123, 33) ' base line
        g.DrawLine(penBox, 20, 22, 20, 33) ' tube end top
        g.DrawLine(penBox, 35, 12, 35, 33)  ' divider
        g.DrawLine(penBox, 50, 2, 50, 33)  ' divider
        g.DrawLine(penBox, 75, 2, 75, 33)  ' divider
        g.DrawLine(penBox, 90, 12, 90, 33)  ' divider
        g.DrawLine(penBox, 105, 22, 105, 33) ' tube end top 
        g.DrawString(phaseName, fnt, BrushState, 130, 8)

        brushWhite.Dispose()
        BrushState.Dispose()
        fnt.Dispose()
        penBox.Dispose()
        regBottom.Dispose()
        regInter.Dispose()
        regBioAge.Dispose()
        regAgit.Dispose()
        polyTop.Dispose()
        polyInter.Dispose()
        polyBA.Dispose()
        polyAgit.Dispose()

    End Sub
    ''' <summary>
    ''' True labels the Main button as synoptic with its icon, False as summary. Callers use it to
    ''' show what Main will bring up next.
    ''' </summary>
    Public Sub SetMainButtonText(ByVal Synoptic As Boolean)
        If Synoptic Then
            btnMain.Text = RM.Rs("SYNB")
            btnMain.Image = picSynoptic.Image
        Else
            btnMain.Text = RM.Rs("SUM")
            btnMain.Image = picSummary.Image
        End If
    End Sub


    Private Sub picGauge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picGauge.Click

    End Sub

    ''' <summary>
    ''' Replaces the designer images with icon files from the install folder. Each load has its own
    ''' Try, so a missing file keeps that control's current image and does not stop the others.
    ''' </summary>
    Private Sub LoadIcons()
        Try
            picSummary.Image = Image.FromFile("C:\DORVONIA\Icons\Summary.Ico")
        Catch ex As Exception
        End Try

        Try
            picSynoptic.Image = Image.FromFile("C:\DORVONIA\Icons\Synoptic.Ico")
        Catch ex As Exception
        End Try

        Try
            btnCal.Image = Image.FromFile("C:\DORVONIA\Icons\Calib.Ico")
        Catch ex As Exception
        End Try

        Try
            btnCasc.Image = Image.FromFile("C:\DORVONIA\Icons\Cascade.Ico")
        Catch ex As Exception
        End Try

        Try
            btnTrend.Image = Image.FromFile("C:\DORVONIA\Icons\Trend.Ico")
        Catch ex As Exception
        End Try

        Try
            btnPumps.Image = Image.FromFile("C:\DORVONIA\Icons\Pump.Ico")
        Catch ex As Exception
        End Try

        Try
            btnAlarm.Image = Image.FromFile("C:\DORVONIA\Icons\Alarm.Ico")
        Catch ex As Exception
        End Try

        Try
            btnSteril.Image = Image.FromFile("C:\DORVONIA\Icons\Ster.Ico")
        Catch ex As Exception
        End Try

        Try
            btnSetup.Image = Image.FromFile("C:\DORVONIA\Icons\Setup.Ico")
        Catch ex As Exception
        End Try
        Try
            btnSec.Image = Image.FromFile("C:\DORVONIA\Icons\User.Ico")
        Catch ex As Exception

        End Try
        Try
            picGauge.Image = Image.FromFile("C:\DORVONIA\Icons\Gauge.Ico")
        Catch ex As Exception
        End Try

    End Sub

#Region "Logon - Password - Security"


    ''' <summary>
    ''' Shows or hides the three-button security menu below the User button.
    ''' </summary>
    Private Sub btnSec_Click(sender As Object, e As EventArgs) Handles btnSec.Click
        If btnLogOff.Visible Then
            btnLogOff.Visible = False
            btnLogOn.Visible = False
            btnChgPW.Visible = False
        Else
            btnLogOff.Visible = True
            btnLogOn.Visible = True
            btnChgPW.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Hides the menu unless the pointer is over it: x up to 152 and y 80–200, where the three
    ''' buttons sit. Those form positions equal screen coordinates because Load places the
    ''' borderless form at 0,0. The check keeps the menu visible when focus moves to one of its own
    ''' buttons.
    ''' </summary>
    Private Sub btnSec_LostFocus(sender As Object, e As EventArgs) Handles btnSec.LostFocus
        Dim t As Point = MousePosition

        If t.X > 152 Or t.Y < 80 Or t.Y > 200 Then
            btnLogOn.Visible = False
            btnLogOff.Visible = False
            btnChgPW.Visible = False
            Refresh()
        End If
    End Sub

    Private Sub btnLogOff_Click(sender As Object, e As EventArgs) Handles btnLogOff.Click

        LogOff()

        btnLogOn.Visible = False
        btnLogOff.Visible = False
        btnChgPW.Visible = False
        Refresh()

    End Sub

    ''' <summary>
    ''' Acts only with security enabled: it logs off, drops to level 100 and returns to the summary.
    ''' On the main screen SynopticOn is set to True, because ChangeScreen(0) then switches it to
    ''' False; elsewhere it is set to False directly. Either way the summary is built. The screen
    ''' buttons stay disabled until the next logon.
    ''' </summary>
    Public Sub LogOff()
        If gSecurityObj IsNot Nothing Then
            If gSecurityObj.Enabled Then
                gSecurityObj.LogOff()
                CurrentPrivilegeLevel = 100
                If CurrentScreen = 0 Then
                    For i As Integer = 0 To 3
                        SynopticOn(i) = True
                    Next
                Else
                    For i As Integer = 0 To 3
                        SynopticOn(i) = False
                    Next
                End If
                picScrLbl.Image = picSummary.Image
                ChangeScreen(0)
                SetMainButtonEnable(False)
            End If

        End If
    End Sub

    Private Sub btnLogOn_Click(sender As Object, e As EventArgs) Handles btnLogOn.Click
        If gSecurityObj IsNot Nothing Then
            DoLogonDialog()
        End If
        btnLogOn.Visible = False
        btnLogOff.Visible = False
        btnChgPW.Visible = False
        ' Logon counts as user activity, so the auto-logoff count restarts.
        LogOffTimer = 0
        Refresh()
    End Sub

    Private Sub btnChgPW_Click(sender As Object, e As EventArgs) Handles btnChgPW.Click
        btnLogOn.Visible = False
        btnLogOff.Visible = False
        btnChgPW.Visible = False
        Refresh()
        Try

            ' Requires a logged-on user. The keyboard dialog collects the old password and the new
            ' one. The new value (ConfirmText) is stored through AddUser with the same name and
            ' privilege, but only when the entered old password matches the stored one. Exceptions
            ' are ignored.
            Dim lgn As New frmkbd
            If gSecurityObj Is Nothing Then Return
            Dim c As clsUserInfo = gSecurityObj.CurrentUser
            If c Is Nothing Then
                MsgBox("Cannot change password - no user is currently logged on.", , "Zenbrook Security System")
                Return
            End If
            lgn.Visible = False
            lgn.ChgPW = True
            lgn.SetExistingValue(c.UserName, "")
            lgn.ShowDialog()
            If lgn.Cancel Then lgn.Dispose() : Return

            Dim pw As String = lgn.Password
            Dim cpw As String = lgn.ConfirmText
            If c.Password = pw Then
                gSecurityObj.AddUser(c.UserName, cpw, c.PrivilegeLevel)
            Else
                MsgBox("Old Password is Incorrect - Password not changed", , "Security System")
            End If
            lgn.Dispose()
        Catch

        End Try

    End Sub

#End Region

#Region "Frm Status Control - Open - Hide - Get Status"
    ''' <summary>
    ''' At most one status form exists: ShowStatus reuses it, HideStatus closes and clears it, and
    ''' StatusOn reports whether it is held.
    ''' </summary>
    Private frmStat As frmStatus
    Public Sub ShowStatus()
        ' The current bus and logger are passed on every call, so a reused form sees objects that
        ' were replaced since it was created.
        If frmStat Is Nothing Then frmStat = New frmStatus
        frmStat.CtrlBus = objControlBus
        frmStat.DLogger = gobjLogger
        frmStat.Show()
        Return
    End Sub
    Public Sub HideStatus()
        frmStat.Close()
        frmStat = Nothing
        Return
    End Sub
    Public ReadOnly Property StatusOn() As Boolean
        Get
            If frmStat IsNot Nothing Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Main and Trend are not touched, so they stay usable without logon.
    ''' </summary>
    Public Sub SetMainButtonEnable(ByVal En As Boolean)
        btnCasc.Enabled = En
        btnPumps.Enabled = En
        btnSetup.Enabled = En
        btnSteril.Enabled = En
        btnAlarm.Enabled = En
        btnCal.Enabled = En
    End Sub


    ''' <summary>
    ''' Replaces the child form with the detail form for loop ilp of the selected unit; 255 means no
    ''' loop and only closes the current form. Overlay loops get the overlay form, and other types
    ''' get the gauge form. For a gauge, the loop is saved as ilp + 32 in gCurrentScreen (loop 4
    ''' gives 36) so ChangeUnit can reopen it. CurrentScreen becomes −1, so any screen button counts
    ''' as a change. ChangeUnit uses this without privilege or lock checks.
    ''' </summary>
    Public Sub CallGauge(ByVal ilp As Integer)

        Try
            LogOffTimer = 0
            Dim k As Integer = 0

            If CurrentForm IsNot Nothing Then
                CurrentForm.Close()
                CurrentForm.Dispose()
                CurrentForm = Nothing
                GC.Collect()
            End If

            If ilp = 255 Then Exit Sub

            Select Case goLoops(UnitNumber, ilp).LoopType
                Case clsB310Loop.LpType.LT_MIX
                    Dim frmOvr As New frmOvrly
                    frmOvr.MdiParent = MainForm
                    frmOvr.Visible = False
                    frmOvr.UnitNum = UnitNumber
                    frmOvr.LoopNum = ilp
                    frmOvr.Show()
                    CurrentForm = frmOvr
                    MainForm.ChangeScreenDisp(RM.Rs("OVLS"))
                    MainForm.SetMainButtonText(False)
                    CurrentScreen = -1
                Case Else
                    Dim frmA As New frmGauge
                    frmA.MdiParent = MainForm
                    frmA.Visible = False
                    frmA.UnitNumber = UnitNumber
                    frmA.LoopNumber = ilp
                    frmA.Show()
                    CurrentForm = frmA
                    MainForm.ChangeScreenDisp(RM.Rs("GAUGE"))
                    MainForm.SetMainButtonText(False)
                    MainForm.picScrLbl.Image = MainForm.picGauge.Image
                    gCurrentScreen(UnitNumber) = ilp + 32
                    CurrentScreen = -1
            End Select

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "INNUMBER_Button")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        End Try


    End Sub

    ''' <summary>
    ''' Version of CallGauge for user requests: it needs privilege 20 or less and an active,
    ''' unlocked unit. CurrentScreen is set to −1 first, so the pump case's ChangeScreen(4) never
    ''' takes the same-screen shortcut. Pump loop types go to the pumps screen instead of a gauge.
    ''' Afterwards the Main button shows the synoptic label.
    ''' </summary>
    Public Sub CallGaugeScreen(ByVal iLp As Integer)

        Try
            LogOffTimer = 0
            If CurrentPrivilegeLevel > 20 Then Exit Sub
            If Not objController(UnitNumber).Active Or objController(UnitNumber).OITLocked Then Exit Sub

            CurrentScreen = -1
            If CurrentForm IsNot Nothing Then
                CurrentForm.Close()
                CurrentForm.Dispose()
                CurrentForm = Nothing
                GC.Collect()
            End If
            If iLp <> 255 Then
                Select Case goLoops(UnitNumber, iLp).LoopType
                    Case clsB310Loop.LpType.LT_MIX
                        Dim frmOvr As New frmOvrly
                        frmOvr.MdiParent = MainForm
                        frmOvr.Visible = False
                        frmOvr.UnitNum = UnitNumber
                        frmOvr.LoopNum = iLp
                        frmOvr.Show()
                        CurrentForm = frmOvr
                        MainForm.ChangeScreenDisp(RM.Rs("OVLS"))
                    Case clsB310Loop.LpType.LT_VSPUMP, clsB310Loop.LpType.LT_FS_PUMP
                        MainForm.picScrLbl.Image = MainForm.btnPumps.Image
                        MainForm.ChangeScreen(4)
                    Case Else
                        Dim frmA As New frmGauge
                        frmA.MdiParent = MainForm
                        frmA.Visible = False
                        frmA.UnitNumber = UnitNumber

                        frmA.LoopNumber = iLp
                        frmA.Show()
                        CurrentForm = frmA
                        MainForm.ChangeScreenDisp(RM.Rs("GAUGE"))

                        MainForm.picScrLbl.Image = MainForm.picGauge.Image

                        gCurrentScreen(UnitNumber) = iLp + 32
                        CurrentScreen = -1
                End Select
                MainForm.SetMainButtonText(True)
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "INNUMBER_Button")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        End Try

    End Sub
    ''' <summary>
    ''' Uses the same checks as CallGaugeScreen. Setting CurrentScreen to −1 makes ChangeScreen(6)
    ''' rebuild even when sterilize is already open. ChangeScreen(6) still applies its own active
    ''' and unit-type checks.
    ''' </summary>
    Public Sub CallSterilizeScreen()

        Try
            LogOffTimer = 0
            If CurrentPrivilegeLevel > 20 Then Exit Sub
            If Not objController(UnitNumber).Active Or objController(UnitNumber).OITLocked Then Exit Sub
            CurrentScreen = -1
            If CurrentForm IsNot Nothing Then
                CurrentForm.Close()
                CurrentForm.Dispose()
                CurrentForm = Nothing
                GC.Collect()
            End If
            MainForm.picScrLbl.Image = MainForm.btnSteril.Image
            MainForm.ChangeScreen(6)
            MainForm.SetMainButtonText(True)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "INNUMBER_Button")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        End Try

    End Sub


End Class  'End Form Class
