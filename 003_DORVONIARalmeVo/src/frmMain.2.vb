' Builds and drives the operator panel's main MDI window. The constructor checks for D:\Active,
' loads settings and language, stops if another copy is running, opens the controller bus, polls
' it for unit types and lays out the title, button and unit panels. On Load the three controllers
' and their 32 loops are copied into the global objController and goLoops arrays, the first active
' unit is selected, the summary screen opens and Timer1 starts. Each tick refreshes the clock, the
' SCADA port check, controller status, the unit buttons and the pump flow totals. Screen changes
' close the single child in modForms.CurrentForm before opening the next, and gCurrentScreen keeps
' each unit's last screen so ChangeUnit can restore it.
Imports System.ComponentModel
Imports Microsoft.Win32
Imports System.Object
Imports System.Drawing.Color
Imports System.Drawing.Drawing2D
Imports B310CTRL
Imports B310CTRL.clsB310Loop
Imports frmPopUps
Imports frmSetupPages
Imports System.IO

Public Class frmMain

    'MDI PARENT FORM

    ' FORM NOTES:
    ' * Program should start with this form.  Only one instance is ever displayed.
    ' * The child forms are initiated by this form.

    Private TimerFlag As Boolean
    ''' <summary>
    ''' Number of timer ticks that skip MainUpdate1. While it is positive, each tick decrements it
    ''' instead of running the update.
    ''' </summary>
    Public UpdateDelay As Integer = 0
    ''' <summary>
    ''' Set to the time frmMain_Load finishes its setup, just before Timer1 is enabled.
    ''' </summary>
    Public RestartTime As Date = Nothing

    'Initialize
    Public TopLoopNum(3) As Integer

    Private LastAlmUnit As Integer = 0
    Private LastAlmLoop As Integer = -1
    Private LastAlmCnt As Integer = 0

    Private VesselLightTimer As Integer = 0
    ''' <summary>
    ''' Status window created lazily by ShowStatus and dropped by HideStatus. StatusOn reports
    ''' whether it currently exists.
    ''' </summary>
    Private frmStat As frmStatus

    ''' <summary>
    ''' The order of the steps below matters: settings and language must exist before anything reads
    ''' RM, the bus must exist before it is scanned, and UnitIni must be filled before the panels
    ''' copy unit names from it.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Dim bRunning As Boolean
        Dim iFound As Integer
        Dim iScan As Integer
        Dim procs() As Process
        Dim iScr As Integer
        Dim iUnit As Integer
        ' Everything runs inside one Try, so a failure at any step shows a message box, logs the
        ' error and leaves the form built only up to that step.
        Try
            gSBCType = GetSBCType()
            LastRestartTime = Date.Now
            RestartAck = False
            ' Startup needs D:\Active, which also holds the event log opened below. Without it the
            ' process ends through End before any settings are read.
            If Not Directory.Exists("D:\Active\") Then
                MsgBox("The Writable Flash partition is corrupt. The program will shut down. " & vbCrLf & "Contact the QUAVOVEX service department at www.service.example.", MsgBoxStyle.Critical, "Flash Configuration Error")
                End
            End If
            FillMainIni()
            RM = New clsResMgr
            ' There is no Case Else, so a Language value outside these four leaves RM at whatever
            ' language clsResMgr starts with.
            Select Case MainIni.Language
                Case "English"
                    RM.Language = clsResMgr.Lang.English
                Case "German"
                    RM.Language = clsResMgr.Lang.German
                Case "French"
                    RM.Language = clsResMgr.Lang.French
                Case "Spanish"
                    RM.Language = clsResMgr.Lang.Spanish
            End Select

            bRunning = False
            ' When another copy is already running, construction stops here, before the bus is
            ' opened or MainForm and the screen arrays are set.
            bRunning = isProcessRunning()
            If bRunning Then
                Me.Close()
                Exit Sub
            End If

            ' Only the first process with this name is killed. Any further processes with the same
            ' name keep running.
            procs = Process.GetProcessesByName("QUAVOVEXUtility")
            If procs.GetLength(0) > 0 Then procs(0).Kill()

            ' MainForm is the shared handle other code uses to reach this window. CallGauge, for
            ' example, reads picGauge through it.
            MainForm = Me
            ' Four slots, 0 to 3, are cleared here, although the unit buttons and loops elsewhere
            ' in this form use units 0 to 2.
            For iScr = 0 To 3
                TopLoopNum(iScr) = 0
                gCurrentScreen(iScr) = 0
            Next

            ' The log file sits in the D:\Active folder checked above. With FilterLevel at Test,
            ' the Test-level trace messages written throughout this form are recorded.
            EvLogger = New clsQUAVOVEXEventLogger("D:\Active\EventLog.log", "NBSCTRL event log")
            EvLogger.FilterLevel = clsQUAVOVEXEventLogger.LogType.Test
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Test, clsQUAVOVEXEventLogger.LogTargets.File, "frmMain Created")

            ' Any bus object left in the shared objControlBus is disposed before a new one is
            ' created, so only one bus object is in use.
            If Not objControlBus Is Nothing Then
                objControlBus.Dispose()
                objControlBus = Nothing
            End If
            objControlBus = New clsB310ControlBus(1, 38400)

            ' Each pass waits one second, copies the unit types that controllers 0 to 3 report
            ' into UnitIni, and ends as soon as unit 0, 1 or 2 reports type 0, or after 10 passes.
            ' For example, if unit 1 reports 0 on the third pass, iFound becomes 0 and the loop
            ' ends with iScan at 3.
            iFound = -1
            iScan = 0
            Do
                System.Threading.Thread.Sleep(1000)
                UnitIni(0).UnitType = objControlBus.Controllers(0).UnitType
                UnitIni(1).UnitType = objControlBus.Controllers(1).UnitType
                UnitIni(2).UnitType = objControlBus.Controllers(2).UnitType
                UnitIni(3).UnitType = objControlBus.Controllers(3).UnitType
                ' Only units 0 to 2 are tested. The type copied for UnitIni(3) never ends the
                ' loop.
                If UnitIni(0).UnitType = 0 Then
                    iFound = 0
                ElseIf UnitIni(1).UnitType = 0 Then
                    iFound = 0
                ElseIf UnitIni(2).UnitType = 0 Then
                    iFound = 0
                End If
                iScan = iScan + 1
                objControlBus.ScanFlag = True
            Loop While iFound = -1 And iScan < 10
            ' The message is informational only. Startup continues whether or not the scan
            ' succeeded.
            If iFound = -1 Then MsgBox("No hardware found after five scans.  Please check connections.")

            ' This compares two equal constants, so on every start the mouse cursor is hidden and
            ' CheckEWFStatus runs. Ctrl-A in frmMain_KeyPress shows the cursor again.
            If UCase("D:\") = "D:\" Then
                Cursor.Hide()
                CheckEWFStatus()
            End If

            ' The data logger receives the global loop array, which frmMain_Load later fills from
            ' the bus. ChangeScreen refuses to open the trend screen while gobjLogger is Nothing.
            gobjLogger = New clsDataLogger(goLoops)
            dLastTotalUpdate = DateAdd(DateInterval.Minute, -1, Now)
            modForms.SetMainDirectory()
            SetDefaultValues()
            ' FillUnitIni reloads each unit's settings, and the unit type found by the scan is
            ' then written back into that unit's stored settings. Slot 3 is neither loaded nor
            ' saved here.
            For iUnit = 0 To 2
                FillUnitIni(iUnit)
                SaveControlIniValue(iUnit, "UnitType", CStr(UnitIni(iUnit).UnitType))
            Next

            ' The panels are set up after FillUnitIni because SetupPanel5 copies UnitName from
            ' UnitIni onto the unit buttons.
            SetupPanel1()
            SetupPanel3()
            SetupPanel5()
            ' The log type here is the numeric value 16 cast to the LogType enumeration rather
            ' than a named member.
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(CType(16, clsQUAVOVEXEventLogger.LogType), clsQUAVOVEXEventLogger.LogTargets.File, "frmMain Controls Setup")
        Catch ex As System.Exception
            MsgBox("Error in frmMain.New: " & ex.ToString())
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ErrorMsg, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The getter has no body, so it returns Nothing. The sTemp parameter is not read, and the
    ''' setter writes the title label just as ChangeScreenDisp does.
    ''' </summary>
    Public Property SetFormLabel(ByVal sTemp As String)
        Get
        End Get
        Set(ByVal Value)
            P1LabelForm.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter stores 10 only when Value is 10. Any other value, including Nothing, stores 8.
    ''' The getter has no body and returns Nothing.
    ''' </summary>
    Public Property NumberofButtons() As Object
        Get
            'Public so properties can be used later to get info
        End Get
        Set(ByVal Value)
            'Use  Value to replace setting values before ' applying...
            If Value = 8 Then
                iNumberButtons = 8
            ElseIf Value = 10 Then
                iNumberButtons = 10
            Else
                iNumberButtons = 8
            End If
        End Set
    End Property

    ''' <summary>
    ''' Opens screen iScrn for the selected unit. The value -1 only relabels the window as the
    ''' summary, and a request for the current screen is ignored. Otherwise the open child is closed
    ''' and disposed, the tracked buttons are reset to default colours, and the new child is created
    ''' hidden, shown and stored in modForms.CurrentForm. The title is then set, with " - OIT
    ''' Locked" appended when the unit's controller is locked.
    ''' </summary>
    Public Sub ChangeScreen(ByVal iScrn As Integer)

        Try
            'Local variable(s) to hold value(s)
            Dim sTitle As String = ""
            Dim stemp As String = ""
            Dim iTop As Integer = 0
            Dim frmCal As frmCalib
            Dim frmTab As frmTabSetup
            Dim frmCasc As frmBF115Casc
            Dim frmTrnd As frmTrend
            Dim frmGeo As frmPump
            Dim frmFrm As Formcolor

            stemp = ""
            sTitle = ""
            iTop = 0

            ' The locked title is written before the early exits, so it stays on screen when the
            ' request matches the current screen and the method returns at once. The -1 path
            ' overwrites it with the summary title.
            If objController(UnitNumber).OITLocked Then
                sTitle = Globals.RM.Rs("MAINS") & " - OIT Locked"
                ChangeScreenDisp(sTitle)
            End If

            'Reset Logoff Timer
            LogOffTimer = 0
            ' The -1 path marks both CurrentScreen and this unit's gCurrentScreen as MainScn and
            ' sets the summary title, but leaves the open child form in place. ChangeUnit and
            ' ChangeOperMode use it when a unit is no longer locked.
            If iScrn = -1 Then
                'Any screen can go to main by command
                CurrentScreen = E_CurrentScreenValue.MainScn
                ChangeScreenDisp(Globals.RM.Rs("SUMSC"))
                gCurrentScreen(UnitNumber) = E_CurrentScreenValue.MainScn
                Exit Sub
            End If
            'Set current screen
            If iScrn = CurrentScreen Then Exit Sub
            ' Both the window-wide and per-unit screen numbers are updated before the new form is
            ' built. A case below that exits early, such as an inactive controller or a missing
            ' logger, still leaves that screen recorded as current, so repeating the same request
            ' returns at the equality check above.
            CurrentScreen = iScrn
            gCurrentScreen(UnitNumber) = iScrn
            'New way to unload all active (old) child forms
            If modForms.CurrentForm Is Nothing = False Then
                modForms.CurrentForm.Close()
                modForms.CurrentForm.Dispose()
                modForms.CurrentForm = Nothing
                GC.Collect()
            End If

            ' Only five buttons are reset here. btnTrend is not recoloured, either here or in case
            ' 3.
            btnMain.BackColor = Globals.clrButtonDefaultBack
            btnMain.ForeColor = Globals.clrButtonDefaultFore
            btnCal.BackColor = Globals.clrButtonDefaultBack
            btnCal.ForeColor = Globals.clrButtonDefaultFore
            btnCasc.BackColor = Globals.clrButtonDefaultBack
            btnCasc.ForeColor = Globals.clrButtonDefaultFore
            btnPumps.BackColor = Globals.clrButtonDefaultBack
            btnPumps.ForeColor = Globals.clrButtonDefaultFore
            btnSetup.BackColor = Globals.clrButtonDefaultBack
            btnSetup.ForeColor = Globals.clrButtonDefaultFore

            ' The case values are the screen numbers passed by the click handlers through
            ' E_CurrentScreenValue. Cases 5, 6 and 7 create no form, so after the old child is
            ' closed none is open and the title becomes an empty string.
            Select Case iScrn
                'MAIN
                Case 0
                    frmFrm = New Formcolor
                    frmFrm.MdiParent = Me
                    frmFrm.Visible = False
                    frmFrm.Show()
                    modForms.CurrentForm = frmFrm
                    sTitle = Globals.RM.Rs("SUMSC")
                    btnMain.BackColor = Globals.clrButtonSelectBack
                    btnMain.ForeColor = Globals.clrButtonSelectFore
                    ' The title icon is restored to the summary image, and SetMainButtonText puts
                    ' the summary text and image back on btnMain after a gauge screen has replaced
                    ' them.
                    Me.picScrLbl.Image = Me.picSummary.Image
                    SetMainButtonText(True)

                    btnMain.Select()
                    'CALIBRATION
                Case 1
                    ' Cases 1 to 4 need an active controller on the selected unit. Without one,
                    ' the method returns after the old child has already been closed, leaving no
                    ' child open and the title unchanged.
                    If objController(UnitNumber).Active = False Then Exit Sub
                    frmCal = New frmCalib
                    frmCal.MdiParent = Me
                    frmCal.Visible = False
                    ' UnitNumber is passed to frmCalib through a call here, whereas the trend and
                    ' pump forms receive it through a property assignment.
                    frmCal.UnitNumber(UnitNumber)
                    frmCal.Show()
                    modForms.CurrentForm = frmCal

                    sTitle = Globals.RM.Rs("CALS")
                    btnCal.BackColor = Globals.clrButtonSelectBack
                    btnCal.ForeColor = Globals.clrButtonSelectFore
                    'CASCADE
                Case 2
                    If objController(UnitNumber).Active = False Then Exit Sub
                    frmCasc = New frmBF115Casc
                    frmCasc.MdiParent = Me
                    frmCasc.Visible = False
                    frmCasc.Show()
                    modForms.CurrentForm = frmCasc
                    sTitle = Globals.RM.Rs("CASCS")
                    btnCasc.BackColor = Globals.clrButtonSelectBack
                    btnCasc.ForeColor = Globals.clrButtonSelectFore
                    'TREND
                Case 3
                    If objController(UnitNumber).Active = False Then Exit Sub
                    frmTrnd = New frmTrend
                    frmTrnd.MdiParent = Me
                    frmTrnd.UnitNumber = UnitNumber
                    ' The trend form needs the data logger created in the constructor. If there is
                    ' none, the form object made above is never shown and the method returns after
                    ' the message.
                    If gobjLogger Is Nothing Then
                        MsgBox("Cannot show a trend form until a datalogger is started.")
                        Exit Sub
                    Else
                        frmTrnd.Logger = gobjLogger
                    End If
                    frmTrnd.Show()
                    modForms.CurrentForm = frmTrnd
                    sTitle = Globals.RM.Rs("TRENDS")
                    'PUMP
                Case 4
                    If objController(UnitNumber).Active = False Then Exit Sub
                    frmGeo = New frmPump
                    frmGeo.MdiParent = Me
                    frmGeo.UnitNumber = UnitNumber
                    frmGeo.Visible = False
                    frmGeo.Show()
                    modForms.CurrentForm = frmGeo
                    sTitle = Globals.RM.Rs("PUMPS")
                    btnPumps.BackColor = Globals.clrButtonSelectBack
                    btnPumps.ForeColor = Globals.clrButtonSelectFore
                    'SAFETY
                Case 5

                    'COMMUNICATION
                Case 6
                    'CONFIG
                Case 7
                    'SETUPS
                Case 8
                    ' Setups does not test Active, so it opens for an inactive unit. The lock and
                    ' privilege checks for this screen are made in btnSetup_Click.
                    frmTab = New frmTabSetup
                    frmTab.MdiParent = Me
                    frmTab.Visible = False
                    frmTab.Show()
                    modForms.CurrentForm = frmTab
                    sTitle = Globals.RM.Rs("SETUPS")
                    btnSetup.BackColor = Globals.clrButtonSelectBack
                    btnSetup.ForeColor = Globals.clrButtonSelectFore
            End Select

            ' This suffix matches the one added at the top of the method, so a locked unit shows
            ' the lock on every screen title.
            If objController(UnitNumber).OITLocked Then
                sTitle = sTitle + " - OIT Locked"
            End If

            ChangeScreenDisp(sTitle)
            Exit Sub
        Catch ex As System.Exception
            ' Errors are shown and logged. CurrentScreen and gCurrentScreen may already hold the
            ' new value even though its form was not shown.
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:MainMDI-ChangeScreen")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ErrorMsg, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        Finally
        End Try
    End Sub

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            Dim YLoop As Integer = 0
            Dim YUnit As Integer = 0
            Dim YCtrlr As Integer = 0

            ' The window is fixed at 800 by 600 at the screen origin. The panel layout relies on
            ' this size: Panel1 is 798 wide and Panel3 fills rows 548 to 597.
            Me.Top = 0
            Me.Left = 0
            Me.Width = 800
            Me.Height = 600

            ' ControllerStatus values used by this form: 0 means not yet connected, 1 means active
            ' and connected, and 2 means it was connected before but is now inactive. All four
            ' slots start at 0.
            For YCtrlr = 0 To 3
                ControllerStatus(YCtrlr) = 0
            Next YCtrlr

            ' Icons must be loaded before ChangeScreen(0) below, because the main case copies
            ' picSummary.Image into the title icon.
            LoadIcons()

            ' With UnitNumber already 0, ChangeUnit(0) in the selection loop below returns at
            ' once. Unit 0 is therefore taken as is, and other units switch through the full
            ' ChangeUnit path.
            UnitNumber = 0

            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Test, clsQUAVOVEXEventLogger.LogTargets.File, "frmMain Load")
            End If

            Dim X As Integer = Screen.PrimaryScreen.Bounds.Height
            Dim Y As Integer = Screen.PrimaryScreen.Bounds.Width
            Try
                ' When the bus reports the status text "Inactive", nothing is copied, and
                ' objController and goLoops keep whatever they held before.
                If (objControlBus Is Nothing = False) Then
                    If (objControlBus.Status = "Inactive") Then
                        MsgBox("NO ControlBus Active", MsgBoxStyle.Critical, "ERROR-Main Form Load")
                    Else
                        ' For each of units 0 to 2, the controller object is published, given the
                        ' version text and the configured unit name, and its 32 loops are copied
                        ' into row YCtrlr of goLoops. The loop copy sits outside the Nothing
                        ' check, so a Nothing controller raises an error that the inner Catch
                        ' reports.
                        For YCtrlr = 0 To 2
                            objController(YCtrlr) = objControlBus.Controllers(YCtrlr)
                            If (Not objController(YCtrlr) Is Nothing) Then
                                objController(YCtrlr).MainVersion = "BF115 Rev 05.01.0003"
                                objController(YCtrlr).UnitName = UnitIni(YCtrlr).UnitName
                            End If

                            ' Transfer all loops to the Global Loops
                            For YLoop = 0 To 31
                                goLoops(YCtrlr, YLoop) = objController(YCtrlr).Loops(YLoop)
                            Next
                        Next
                    End If
                Else
                    MsgBox("NO ControlBus Object", MsgBoxStyle.Critical, "ERROR-Main Form Load")
                End If

            Catch ex As System.Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical, "ERROR-Main Form Load")
                If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ErrorMsg, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End Try
            ' Controller status is refreshed after the copy because it reads objController. It
            ' also sends the unit settings and loop data to the DLL for every controller that is
            ' active for the first time.
            UpdateControllerStatus()

            ' Only the first active controller among 0 to 2 is selected. If none is active,
            ' UnitNumber stays 0.
            For ic As Integer = 0 To 2
                If (Not objController(ic) Is Nothing) Then
                    If objController(ic).Active Then
                        ChangeUnit(ic)
                        Exit For
                    End If
                End If
            Next


            ' The main screen opens before Timer1 is enabled, so the first tick finds the globals
            ' and the child form already in place.
            ChangeScreen(0)
            RestartTime = Now
            Timer1.Enabled = True

        Catch ex As System.Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:MainMDI-Load")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ErrorMsg, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Lays out the title strip along the top: the screen title label (which ChangeScreenDisp
    ''' rewrites), the icon box, a fixed name label, and the mode label that ChangeOperMode later
    ''' switches between the CELL and FERM texts.
    ''' </summary>
    Private Sub SetupPanel1()
        Try
            'Panel on top
            Panel1.Top = 1
            Panel1.Left = 1
            Panel1.Width = 798
            Panel1.BackColor = Globals.clrTitleBack
            P1LabelForm.TextAlign = ContentAlignment.MiddleLeft
            P1LabelForm.Font = Globals.s16Font
            P1LabelForm.ForeColor = Globals.clrTitleFore
            P1LabelForm.BackColor = Globals.clrTitleBack
            picScrLbl.BackColor = Globals.clrTitleBack
            picScrLbl.Image = picSummary.Image

            P1LabelForm.Text = Globals.RM.Rs("MAINS")


            P1LabelQUAVOVEX.Text = "           Contoso     "
            P1LabelQUAVOVEX.TextAlign = ContentAlignment.MiddleLeft
            P1LabelQUAVOVEX.Font = Globals.s16Font
            P1LabelQUAVOVEX.ForeColor = Globals.clrTitleFore
            P1LabelQUAVOVEX.BackColor = Globals.clrTitleBack

            P1LabelMode.Text = Globals.RM.Rs("CELL")
            P1LabelMode.TextAlign = ContentAlignment.MiddleRight
            P1LabelMode.Font = Globals.s16Font
            P1LabelMode.ForeColor = Globals.clrTitleFore
            P1LabelMode.BackColor = Globals.clrTitleBack
        Catch ex As System.Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:MainMDI-SetPanel1")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ErrorMsg, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        Finally
        End Try
    End Sub


    ''' <summary>
    ''' Sets the bottom button strip to 796 by 50 at row 548 and gives the six screen buttons their
    ''' colours and font. The first Black ForeColor on each button is replaced by the default
    ''' foreground two lines later. Positions, widths and texts are set in ConfigureMainButtons.
    ''' </summary>
    Private Sub SetupPanel3()
        Try
            ' START OF SETUP FUNCTION
            Dim Width As Integer = 0
            Dim Button As Integer = 0
            ' SETUP MAIN BUTTONS
            Panel3.Left = 2
            Panel3.Width = 796
            Panel3.Height = 50
            Panel3.Top = 548
            Panel3.BackColor = Globals.clrFormBack

            ' Set Colors

            btnMain.ForeColor = System.Drawing.Color.Black
            btnMain.BackColor = Globals.clrButtonDefaultBack
            btnMain.ForeColor = Globals.clrButtonDefaultFore
            btnMain.Font = Globals.s20Font

            btnCal.ForeColor = System.Drawing.Color.Black
            btnCal.BackColor = Globals.clrButtonDefaultBack
            btnCal.ForeColor = Globals.clrButtonDefaultFore
            btnCal.Font = Globals.s20Font

            btnCasc.ForeColor = System.Drawing.Color.Black
            btnCasc.BackColor = Globals.clrButtonDefaultBack
            btnCasc.ForeColor = Globals.clrButtonDefaultFore
            btnCasc.Font = Globals.s20Font

            btnTrend.ForeColor = System.Drawing.Color.Black
            btnTrend.BackColor = Globals.clrButtonDefaultBack
            btnTrend.ForeColor = Globals.clrButtonDefaultFore
            btnTrend.Font = Globals.s20Font

            btnPumps.ForeColor = System.Drawing.Color.Black
            btnPumps.BackColor = Globals.clrButtonDefaultBack
            btnPumps.ForeColor = Globals.clrButtonDefaultFore
            btnPumps.Font = Globals.s20Font

            btnSetup.ForeColor = System.Drawing.Color.Black
            btnSetup.BackColor = Globals.clrButtonDefaultBack
            btnSetup.ForeColor = Globals.clrButtonDefaultFore
            btnSetup.Font = Globals.s20Font
        Catch ex As System.Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:MainMDI-SetPanel3")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ErrorMsg, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Places the six screen buttons side by side, each 132 wide with a one-pixel gap, at Left = 1
    ''' + index * 133. That gives left edges of 1, 134, 267, 400, 533 and 666 for indexes 0 to 5. It
    ''' runs from frmMain_Activated and from ChangeUnit.
    ''' </summary>
    Public Sub ConfigureMainButtons()
        Try
            Dim Button As Integer = 0
            Dim Width As Integer

            SetMainButtonText(True)
            ' Calibration and Cascade are fixed English texts, while the other buttons take their
            ' text from the language resources in RM.
            btnCal.Text = "Calibration"
            btnCasc.Text = "Cascade"
            btnTrend.Text = Globals.RM.Rs("TREND")
            btnPumps.Text = Globals.RM.Rs("PUMP")
            btnSetup.Text = Globals.RM.Rs("SETUP")


            ' N is not used in the layout below. The six positions are worked out one by one, with
            ' the index counter Button incremented between them.
            Dim N As Integer = 6 'iNumberButtons
            Width = 132

            btnMain.Left = 1 + Button * (Width + 1)
            btnMain.Width = Width
            Button = Button + 1

            btnCal.Left = 1 + Button * (Width + 1)
            btnCal.Width = Width
            Button = Button + 1

            btnCasc.Left = 1 + Button * (Width + 1)
            btnCasc.Width = Width
            Button = Button + 1

            btnTrend.Left = 1 + Button * (Width + 1)
            btnTrend.Width = Width
            Button = Button + 1

            btnPumps.Left = 1 + Button * (Width + 1)
            btnPumps.Width = Width
            Button = Button + 1

            btnSetup.Left = 1 + Button * (Width + 1)
            btnSetup.Width = Width

        Catch ex As System.Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:MainMDI-ConfigureMainButtons")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ErrorMsg, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' The three unit buttons start hidden with the configured names. MainUpdate1 shows them,
    ''' highlights the selected one or marks them as lost on each tick, according to
    ''' ControllerStatus.
    ''' </summary>
    Public Sub SetupPanel5()
        Try
            Dim Button As Integer = 0
            Dim Width As Integer = 0

            ' END OF SETUP FUNCTION
            Panel5.BackColor = Globals.clrFormBack

            '' unit select
            btnUnit1.Visible = False
            btnUnit1.TextAlign = ContentAlignment.MiddleCenter
            btnUnit1.BackColor = Globals.clrButtonDefaultBack
            btnUnit1.ForeColor = Globals.clrButtonDefaultFore
            btnUnit1.Font = Globals.s16Font
            btnUnit1.Text = UnitIni(0).UnitName

            btnUnit2.Visible = False
            btnUnit2.TextAlign = ContentAlignment.MiddleCenter
            btnUnit2.BackColor = Globals.clrButtonDefaultBack
            btnUnit2.ForeColor = Globals.clrButtonDefaultFore
            btnUnit2.Font = Globals.s16Font
            btnUnit2.Text = UnitIni(1).UnitName

            btnUnit3.Visible = False
            btnUnit3.TextAlign = ContentAlignment.MiddleCenter
            btnUnit3.BackColor = Globals.clrButtonDefaultBack
            btnUnit3.ForeColor = Globals.clrButtonDefaultFore
            btnUnit3.Font = Globals.s16Font
            btnUnit3.Text = UnitIni(2).UnitName

            '' time and pump types
            P2LabelTime.Text = ""
            ' The clock label starts empty and is filled by GetTime on every timer tick.
            P2LabelTime.BorderStyle = BorderStyle.None
            P2LabelTime.TextAlign = ContentAlignment.MiddleRight
            P2LabelTime.Font = Globals.s16Font
            P2LabelTime.BackColor = System.Drawing.Color.LightGray
            P2LabelTime.ForeColor = Globals.clrTextDefaultFore

        Catch ex As System.Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:MainMDI-SetPanel5")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ErrorMsg, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' This is the single place where screen titles reach the title label. ChangeScreen, ChangeUnit
    ''' and CallGauge all pass their titles through it.
    ''' </summary>
    Public Sub ChangeScreenDisp(ByVal stemp As String)
        Try
            P1LabelForm.Text = stemp
        Catch ex As System.Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:MainMDI-ChgScreenDisp")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ErrorMsg, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        Finally
        End Try
    End Sub

    Private Sub GetTime()
        Try
            'GETS TIME
            Dim sLine As String
            ' The invariant culture keeps month abbreviations in English whatever the selected
            ' language. The text is a two-digit day, a three-letter month, a four-digit year,
            ' three spaces and a 24-hour time.
            sLine = Date.Now.ToString("dd MMM yyyy   HH:mm", System.Globalization.DateTimeFormatInfo.InvariantInfo)
            P2LabelTime.Text = sLine
        Catch ex As System.Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:MainMDI-GetTime")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ErrorMsg, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Shuts down in a fixed order: the timer first, so no tick touches loops that are being
    ''' cleared, then every loop is deactivated and released, then the controllers are released, and
    ''' finally the bus is disposed. iProgress appears in the error message to show which stage was
    ''' reached: 2 while clearing loops, 4 while releasing controllers and 5 while disposing the
    ''' bus.
    ''' </summary>
    Private Sub frmMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim iProgress As Integer = 0
        Try
            Dim X As Integer = 0
            Dim Y As Integer = 0

            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Test, clsQUAVOVEXEventLogger.LogTargets.File, "frmMain Closing")
            End If
            If Me.Timer1.Enabled Then Me.Timer1.Enabled = False

            iProgress = 2
            'deactivate loops
            For X = 0 To 2
                For Y = 0 To 31
                    If (Not goLoops(X, Y) Is Nothing) Then
                        goLoops(X, Y).Active = False
                        goLoops(X, Y) = Nothing
                    End If
                Next
            Next
            iProgress = 3
            iProgress = 4
            'deactivate Controls
            For X = 0 To 2
                If (Not objController(X) Is Nothing) Then
                    objController(X) = Nothing
                End If
            Next
            ' Dispose of control bus
            iProgress = 5
            If (Not objControlBus Is Nothing) Then
                objControlBus.Dispose()
                objControlBus = Nothing
            End If
        Catch ex As System.Exception
            MsgBox(ex.Message & vbCrLf & CStr(iProgress) & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:MainMDI-Closing")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ErrorMsg, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        Finally
        End Try
        ''must be last...freezes up NT
        modForms.EndProgram()
    End Sub

    ''' <summary>
    ''' Selects unit iTemp and reopens the screen that unit last showed, as recorded in
    ''' gCurrentScreen. It then re-applies lock handling, the mode label and the button layout.
    ''' Selecting the unit that is already current returns at once, so none of that runs.
    ''' </summary>
    Public Sub ChangeUnit(ByVal iTemp As Integer)

        Try
            Dim iSavUnit As Integer
            LogOffTimer = 0
            'CODE DOES NOT ALLOW UNIT 1 TO CHANGE TO UNIT 2 IF NO BUTTON
            Dim UpdateNum As Integer = 0

            If UnitNumber = iTemp Then Exit Sub
            'save current unit
            iSavUnit = UnitNumber
            ' changes selected unit
            UnitNumber = iTemp

            'Must make sure that the correct form gets
            'that arrow
            If gCurrentScreen(UnitNumber) >= E_CurrentScreenValue.GaugeOff Then
                ' show gauge screen
                CallGauge(gCurrentScreen(UnitNumber) - E_CurrentScreenValue.GaugeOff)
            ElseIf gCurrentScreen(UnitNumber) <> CurrentScreen Then
                ' call changescreen to total update 
                ChangeScreen(gCurrentScreen(UnitNumber))
            Else
                'YOU ARE ALREADY ON A SCREEN READY TO DO A TOTAL UPDATE
                '   UNLESS IT IS THE GAUGE SCREEN'
                'Let form handle updating for the new unit
                If (Not modForms.CurrentForm Is Nothing) Then
                    modForms.CurrentForm.ChangeUnitUpdate(iTemp)
                End If
            End If

            ' A locked new unit is forced to the main screen. When the previous unit was locked
            ' and the new one is not, ChangeScreen(-1) only resets the recorded screen and title.
            ' Both checks read objController, so both units' controllers must be set.
            If objController(UnitNumber).OITLocked Then
                ChangeScreen(0)
            ElseIf objController(iSavUnit).OITLocked Then
                ChangeScreen(-1)
            End If
            '' change mode name
            ChangeOperMode(UnitNumber)
            'Sets the unlocked buttons
            ConfigureMainButtons()
            Exit Sub
        Catch ex As System.Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:MainMDI-ChangeUnit")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ErrorMsg, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        Finally
        End Try
    End Sub

    ' update the title bar on the form
    ' update commands on the command button or menu lines
    Private Sub MainUpdate1()

        Dim iunit As Integer = 0
        Dim iscrnnum As Integer = 0
        Dim iloop As Integer = 0

        Dim txt As String
        Dim TimeTemp As DateTime
        TimeTemp = Now
        Dim dTimeVal As Double = 0
        Dim Control As System.Windows.Forms.Button

        ' Runs on each timer tick unless UpdateDelay holds it off. It refreshes the mode, the unit
        ' names and the controller status, adjusts the unit buttons for connected and lost units,
        ' and recomputes pump totals.
        Try
            ChangeOperMode(UnitNumber)
            btnUnit1.Text = UnitIni(0).UnitName
            btnUnit2.Text = UnitIni(1).UnitName
            btnUnit3.Text = UnitIni(2).UnitName

            UpdateControllerStatus()

            ' Maps indexes 0 to 2 onto the three unit buttons. A connected active unit gets a
            ' visible button, highlighted when it is the selected unit. A lost unit keeps its
            ' button in the off colour when its status is 2 and hides it when its status is 0.
            For iCtl As Integer = 0 To 2
                If iCtl = 0 Then
                    Control = btnUnit1
                ElseIf iCtl = 1 Then
                    Control = btnUnit2
                ElseIf iCtl = 2 Then
                    Control = btnUnit3
                End If
                ' This reads Active on each objController entry directly, so all three must be set
                ' before the timer runs.
                If objController(iCtl).Active And ControllerStatus(iCtl) = 1 Then
                    Control.Visible = True
                    Control.ForeColor = Globals.clrButtonSelectFore
                    If iCtl = UnitNumber Then
                        Control.BackColor = Globals.clrButtonSelectBack
                    Else
                        Control.BackColor = Globals.clrButtonDefaultBack
                    End If
                Else
                    'Unit is not active or has lost it's connection to
                    'SCADA, Change to main screen if necessary
                    If UnitNumber = iCtl And CurrentScreen <> 8 Then ChangeScreen(E_CurrentScreenValue.MainScn)
                    'Change selected unit if necessary
                    If UnitNumber = iCtl Then
                        For ic As Integer = 0 To 2
                            If objController(ic).Active And ControllerStatus(ic) = 1 Then
                                ChangeUnit(ic)
                                Exit For
                            End If
                        Next
                    End If
                    'Reset button visibility
                    If ControllerStatus(iCtl) = 2 Then
                        Control.ForeColor = Globals.clrButtonSelectFore
                        Control.BackColor = Globals.clrcmdOffBack
                    Else
                        Control.Visible = False
                    End If

                End If
            Next
            Control = Nothing
            ''DO TOTAL UPDATE ONLY IF NEW Unit IS EXISTING
            For iunit = 0 To 2
                If bNewCfgUnit = iunit Then
                Else
                    If objController(iunit).Active Then
                        For iLoop = 0 To 31
                            If goLoops(iunit, iLoop).Active Then
                                Call Module1.PumpCalcTotalFlowRate(iunit, iLoop)
                            End If
                        Next
                    End If
                End If
            Next iunit
            Exit Sub
        Catch ex As System.Exception
            ' Timer1 is switched off before the message box, so no further ticks run. In this
            ' file, only frmMain_Load turns it back on.
            Timer1.Enabled = False
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:MainMDI-MainUpdate1")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ErrorMsg, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Sets the mode label and the controller's operating mode from UnitIni(iunit).ControlMode:
    ''' only the exact text "Fermentation" selects fermenter mode, and anything else selects cell
    ''' mode. It also reacts to changes in the lock state. UnitIni(iunit).OITLocked remembers the
    ''' last lock state seen, so the screen changes and settings writes below happen only on a
    ''' transition, not on every tick.
    ''' </summary>
    Public Sub ChangeOperMode(ByVal iunit As Integer)

        Try
            'Show operating mode
            If Not (UnitIni(iunit).ControlMode = "Fermentation") Then
                P1LabelMode.Text = Globals.RM.Rs("CELL")
                objController(iunit).OperatingMode = clsB310ControlNode.E_B310OperatingMode.Cell_Mode
            Else
                P1LabelMode.Text = Globals.RM.Rs("FERM")
                objController(iunit).OperatingMode = clsB310ControlNode.E_B310OperatingMode.Fermenter_Mode
            End If

            ' Call the current Form's update function with the new unit
            ' The form will update the screen and set UnitNumber according to
            ' user response to a MsgBox.
            If objController(iunit).OITLocked Then

                ' While locked, calibration, cascade and pumps are disabled. Setups stays enabled
                ' so btnSetup_Click can show the lock dialog.
                btnCal.Enabled = False
                btnCasc.Enabled = False
                btnPumps.Enabled = False

                ' For example, when unit 0 becomes locked for the first time, the stored flag goes
                ' from 0 to 1 and is saved, and the screen goes to main. Later ticks find the flag
                ' already at 1 and skip this block.
                If UnitIni(iunit).OITLocked = 0 Then
                    UnitIni(iunit).OITLocked = 1
                    SaveControlIniValue(iunit, "OITLocked", "1")
                    ChangeScreen(E_CurrentScreenValue.MainScn)
                    If (Not modForms.CurrentForm Is Nothing) Then
                        modForms.CurrentForm.ChangeUnitUpdate(UnitNumber)
                    End If
                End If
            Else
                btnCal.Enabled = True
                btnCasc.Enabled = True
                ' Enabling the pumps button depends on the PumpsMod setting of the selected unit,
                ' UnitNumber.
                If UnitIni(UnitNumber).PumpsMod = 1 Then
                    btnPumps.Enabled = True
                Else
                    btnPumps.Enabled = False
                End If

                ' On unlocking, the flag is saved as 0 and ChangeScreen(-1) resets the recorded
                ' screen and title. The open form is then told to refresh for the selected unit.
                If UnitIni(iunit).OITLocked = 1 Then
                    UnitIni(iunit).OITLocked = 0
                    SaveControlIniValue(iunit, "OITLocked", "0")
                    ChangeScreen(-1)
                    If (Not modForms.CurrentForm Is Nothing) Then
                        modForms.CurrentForm.ChangeUnitUpdate(UnitNumber)
                    End If
                End If
            End If


            Exit Sub
        Catch ex As System.Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:MainMDI-ChangeOperatingMode")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ErrorMsg, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        Finally
        End Try
    End Sub


    Private Sub TimeLabel_Click()
        'not done here
    End Sub

    ''' <summary>
    ''' Writes UseMouse=1 into the Mouse section of C:\INITest.txt through
    ''' WritePrivateProfileString. The returned result is not used.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        Dim res As Long
        Dim file As String = "C:\INITest.txt"
        Dim val As String = "1"
        Dim track As String = "UseMouse"
        Dim lab As String = "Mouse"
        res = WritePrivateProfileString(lab, track, val, file)
    End Sub

    ''' <summary>
    ''' CInt of a non-numeric string throws InvalidCastException, so the Catch with its message
    ''' always runs, after LpName has already been set to "34".
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Try
            goLoops(0, 3).LpName = CStr(34)
            goLoops(0, 3).ControlMode = CInt("Help")
        Catch ex As Exception
            MsgBox("Geo Send wrong data type")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ErrorMsg, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Visits each active loop of each active controller without acting on it. The only visible
    ''' result is the message box when an access throws, for example on a Nothing controller or
    ''' loop.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        Try
            Dim lControl As Integer
            For lControl = 0 To 2
                If objController(lControl).Active = True Then
                    Dim lLoop As Integer
                    For lLoop = 0 To 31
                        If goLoops(lControl, lLoop).Active Then
                        Else

                        End If
                    Next
                Else

                End If

            Next
        Catch ex As System.Exception
            MsgBox("Testing Controller Failed")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ErrorMsg, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Reads the UseMouse key from the Mouse section of C:\INITest.txt into STIINtemp and shows
    ''' only the numeric result of the call. The text that was read is not displayed.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim res As Long
        Dim file As String
        Dim iTemp As Integer
        Dim STIINtemp As String = New String(" "c, 4)
        iTemp = 5
        file = "C:\INITest.txt"
        Try
            Dim val As String
            Dim track As String
            Dim lab As String = "Mouse"
            track = "UseMouse"
            val = ""
            res = GetPrivateProfileString(lab, track, val, STIINtemp, iTemp, file)
            MsgBox(res)

        Catch ex As System.Exception
            MsgBox(ex.Message)
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ErrorMsg, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' TimerFlag makes a tick that arrives while an earlier one is still running return at once.
    ''' This can happen while a message box from the earlier tick is open. The flag is set only
    ''' after the maintenance and pumps checks, and it is cleared at the end and before each early
    ''' exit.
    ''' </summary>
    Private Sub Timer1_Tick1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            If TimerFlag = True Then Exit Sub
            ' Maintenance mode ends, and SetNormalMode runs, when the key file name is empty or
            ' the file no longer exists.
            If MaintModeTimer > 0 Then
                If MaintModeTimer = 0 Or MaintKeyFile = "" Or File.Exists(MaintKeyFile) = False Then
                    MaintModeTimer = 0
                    SetNormalMode()
                End If
            End If

            If (UnitIni(UnitNumber).PumpsMod = 1) Then
                btnPumps.Enabled = True
            Else
                btnPumps.Enabled = False
            End If

            TimerFlag = True
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Test, clsQUAVOVEXEventLogger.LogTargets.File, "frmMain Timer Tick")

            GetTime()

            If objControlBus Is Nothing Then
                MsgBox(" frmMain: Lost reference to control bus object.")
                TimerFlag = False
                Exit Sub
            End If
            Dim X As Integer = 0
            ' Each of the three controllers on the bus must still exist. A missing one shows a
            ' message and ends this tick before the SCADA check and the update.
            For CtlNo As Integer = 0 To 2
                If objControlBus.Controllers(CtlNo) Is Nothing Then
                    MsgBox(" frmMain: Lost reference to controller " & CtlNo & ".")
                    TimerFlag = False
                    Exit Sub
                End If
            Next

            ' ScadaTimeout counts down once per tick. When it reaches 0 or below, it is reset to
            ' 60, so the SCADA port on controller 0 is checked once every 60 ticks.
            ScadaTimeout = ScadaTimeout - 1
            If ScadaTimeout <= 0 Then

                'Reset timeout to 60 seconds
                ScadaTimeout = 60

                'Check SCADA Port Communication
                ScadaPortActive = objControlBus.Controllers(0).SCADAPortObj.SCADA_Active

                'Once communication is lost over scada cable, reopen communication to port
                If ScadaPortActive = False Then
                    objControlBus.Controllers(0).SCADAPortObj.SCADACommPort = MainIni.SCADACommPort
                End If

            End If

            ' For example, with UpdateDelay at 3, the next three ticks only decrement it, and the
            ' fourth runs MainUpdate1.
            If UpdateDelay > 0 Then
                UpdateDelay = UpdateDelay - 1
            Else
                MainUpdate1()
            End If

            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Test, clsQUAVOVEXEventLogger.LogTargets.File, "frmMain Timer Tick Exit")
        Catch ex As System.Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:MainMDI-Timer1")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ErrorMsg, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
        Finally
        End Try
        TimerFlag = False
    End Sub

    Private Sub P2LabelTime_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' btnMain's image is the summary icon that SetMainButtonText assigns, so the title icon
    ''' matches the main screen.
    ''' </summary>
    Private Sub btnMain_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMain.Click
        picScrLbl.Image = btnMain.Image
        'Select Main
        ChangeScreen(E_CurrentScreenValue.MainScn)
    End Sub

    Private Sub btnCal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCal.Click
        ' Lower privilege numbers allow more. Calibration, cascade and pumps need a level of 20 or
        ' less, and setups needs 10 or less, so a user at level 15 can open calibration but not
        ' setups.
        If CurrentPrivilegeLevel > 20 Then Exit Sub
        picScrLbl.Image = btnCal.Image
        ChangeScreen(E_CurrentScreenValue.Calibscn)
    End Sub

    Private Sub btnCasc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCasc.Click
        If CurrentPrivilegeLevel > 20 Then Exit Sub
        picScrLbl.Image = btnCasc.Image
        ChangeScreen(E_CurrentScreenValue.Casctrlscn)
    End Sub

    Private Sub btnPumps_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPumps.Click
        If CurrentPrivilegeLevel > 20 Then Exit Sub
        picScrLbl.Image = btnPumps.Image
        ChangeScreen(E_CurrentScreenValue.PumpSize)
    End Sub

    Private Sub btnSetup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSetup.Click
        ' Setups checks privilege and that the controller exists. A locked controller opens the
        ' frmLockInfo dialog, labelled with the SCADA port's mode, instead of the setup screen.
        If CurrentPrivilegeLevel > 10 Then Exit Sub
        If objController(UnitNumber) Is Nothing Then Exit Sub

        If objController(UnitNumber).OITLocked Then
            Dim MsgForm As frmLockInfo
            MsgForm = New frmLockInfo
            MsgForm.SetLabel(objController(UnitNumber).SCADAPortObj.SCADAMode)
            MsgForm.ShowDialog()
            Exit Sub
        End If

        picScrLbl.Image = btnSetup.Image
        ChangeScreen(E_CurrentScreenValue.Setups)
    End Sub

    ''' <summary>
    ''' The three unit buttons map to E_UnitSelect values, which ChangeUnit uses directly as indexes
    ''' into objController and UnitIni.
    ''' </summary>
    Private Sub btnUnit1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnit1.Click
        'Select Unit 1
        ChangeUnit(E_UnitSelect.BF1)

    End Sub
    Private Sub btnUnit2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnit2.Click
        'Select Unit 2
        ChangeUnit(E_UnitSelect.BF2)
    End Sub
    Private Sub btnUnit3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnit3.Click
        'Select Unit 3
        ChangeUnit(E_UnitSelect.BF3)
    End Sub

    ''' <summary>
    ''' The button layout and texts are rebuilt each time the window is activated, for example after
    ''' a dialog closes.
    ''' </summary>
    Private Sub frmMain_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If Not EvLogger Is Nothing Then
            EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Test, clsQUAVOVEXEventLogger.LogTargets.File, "frmMain Activated")
        End If
        ConfigureMainButtons()

    End Sub

    ''' <summary>
    ''' For units 0 to 2, this refreshes UnitIni from each active controller: TMFC count, with a
    ''' range of 20 when the count is above zero and 0 otherwise, the auxiliary pH module flag and
    ''' the unit type. The status is then set to 1. A unit whose status was not 1 first has its unit
    ''' settings and all 32 loop records sent to the DLL. An inactive unit goes from status 1 to 2,
    ''' and status 0 stays 0. For example, a controller returning after a loss moves from 2 back to
    ''' 1 and receives a fresh copy of its settings.
    ''' </summary>
    Private Sub UpdateControllerStatus()
        Dim iCount As Integer = 0

        Try
            For iCtrlr As Integer = 0 To 2
                If Not objController(iCtrlr) Is Nothing Then
                    If objController(iCtrlr).Active Then
                        bHasHdw = True
                        If Not objController(iCtrlr) Is Nothing Then
                            iCount = objController(iCtrlr).GetNumTMFCs
                            If iCount = 0 Then
                                UnitIni(iCtrlr).NumTMFCs = 0
                                UnitIni(iCtrlr).TMFCRange = 0
                            Else
                                UnitIni(iCtrlr).NumTMFCs = iCount
                                UnitIni(iCtrlr).TMFCRange = 20
                            End If
                        Else
                            UnitIni(iCtrlr).NumTMFCs = False
                            UnitIni(iCtrlr).TMFCRange = False
                        End If

                        Dim tempMod As clsB310HdwModule
                        tempMod = objController(iCtrlr).HdwModules(E_HdwModAddress.PhCalibModAddr)

                        If Not tempMod Is Nothing Then
                            If tempMod.Active = True Then UnitIni(iCtrlr).AuxPhModule = 1 Else UnitIni(iCtrlr).AuxPhModule = 0
                        Else
                            UnitIni(iCtrlr).AuxPhModule = 0
                        End If

                        UnitIni(iCtrlr).UnitType = objController(iCtrlr).UnitType
                        If (Not (ControllerStatus(iCtrlr) = 1)) Then
                            SendUnitIniToDLL(iCtrlr)
                            For il As Integer = 0 To 31
                                SendFileDBtoDLL(iCtrlr, il)
                            Next
                        End If
                        ControllerStatus(iCtrlr) = 1

                    Else
                        If ControllerStatus(iCtrlr) = 1 Then
                            ControllerStatus(iCtrlr) = 2
                        End If
                    End If
                Else
                    ' A Nothing controller produces this message on every call, and MainUpdate1
                    ' calls this method on every tick.
                    MsgBox("Controller Object " & iCtrlr & " is nothing.")
                End If

            Next

        Catch ex As System.Exception
            ' Errors here are shown but not written to the event log.
            MsgBox("Error in UpdateController Status.  " + ex.ToString())
        End Try
    End Sub

    Private Sub frmMain_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress

        ' Ctrl-A arrives as character code 1 and Ctrl-Z as code 26. They show and hide the mouse
        ' cursor that the constructor hides.
        Select Case Asc(e.KeyChar)
            Case 1 'ctl-A
                Cursor.Show()
            Case 26 'ctl-Z
                Cursor.Hide()
        End Select

    End Sub

    Private Sub cmdVesselLight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim UnitType As Integer = UnitIni(0).UnitType

    End Sub

    ''' <summary>
    ''' Replaces the current child with the gauge screen for loop ilp of the selected unit. Passing
    ''' 255 closes the current child and returns without opening anything or changing the recorded
    ''' screen. Otherwise the gauge is recorded as GaugeOff + ilp for ChangeUnit to restore, and
    ''' CurrentScreen is set to -1 so that any later ChangeScreen request with a real screen number
    ''' differs from it and goes ahead.
    ''' </summary>
    Public Sub CallGauge(ByVal ilp As Integer)
        Try
            LogOffTimer = 0
            Dim iUnit As Integer = 0

            If (Not modForms.CurrentForm Is Nothing) Then
                modForms.CurrentForm.Close()
                modForms.CurrentForm.Dispose()
                modForms.CurrentForm = Nothing
            End If

            If ilp = 255 Then Exit Sub

            Dim frmGaugeScr As frmGauge = New frmGauge
            frmGaugeScr.MdiParent = MainForm
            frmGaugeScr.Visible = False
            frmGaugeScr.UnitNumber = UnitNumber
            frmGaugeScr.LoopNumber = ilp

            frmGaugeScr.Show()
            modForms.CurrentForm = frmGaugeScr

            ChangeScreenDisp(Globals.RM.Rs("GAUGE"))
            ' Synoptic is not read by SetMainButtonText, so this call gives btnMain the same
            ' summary text and image as the True call.
            SetMainButtonText(False)

            picScrLbl.Image = MainForm.picGauge.Image
            gCurrentScreen(UnitNumber) = E_CurrentScreenValue.GaugeOff + ilp
            CurrentScreen = -1


        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "INNUMBER_Button")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ErrorMsg, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Sets btnMain to the summary text from RM and the summary icon, whatever value Synoptic has.
    ''' </summary>
    Public Sub SetMainButtonText(ByVal Synoptic As Boolean)
        btnMain.Text = RM.Rs("SUM")
        btnMain.Image = picSummary.Image
    End Sub

    ''' <summary>
    ''' Each icon loads in its own Try, so a missing or unreadable file leaves only that image empty
    ''' and the rest still load.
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
            btnPumps.Image = Image.FromFile("C:\DORVONIA\Icons\Pump.Ico")
        Catch ex As Exception
        End Try
        Try
            btnSetup.Image = Image.FromFile("C:\DORVONIA\Icons\Setup.Ico")
        Catch ex As Exception
        End Try
        Try
            picGauge.Image = Image.FromFile("C:\DORVONIA\Icons\Gauge.Ico")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' An existing status window is reused. The current bus object is passed to it on every call
    ''' before it is shown.
    ''' </summary>
    Public Sub ShowStatus()
        If frmStat Is Nothing Then frmStat = New frmStatus
        frmStat.CtrlBus = objControlBus
        frmStat.Show()
    End Sub
    ''' <summary>
    ''' Closes the window and drops the reference, so StatusOn becomes False and the next ShowStatus
    ''' creates a new window.
    ''' </summary>
    Public Sub HideStatus()
        frmStat.Close()
        frmStat = Nothing
    End Sub
    Public ReadOnly Property StatusOn() As Boolean
        Get
            If frmStat Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    ''' <summary>
    ''' The pumps button follows En only when the selected unit has PumpsMod set to 1. Otherwise it
    ''' stays disabled.
    ''' </summary>
    Public Sub SetMainButtonEnable(ByVal En As Boolean)
        btnCasc.Enabled = En
        If (UnitIni(UnitNumber).PumpsMod = 1) Then
            btnPumps.Enabled = En
        Else
            btnPumps.Enabled = False
        End If

        btnSetup.Enabled = En
        btnCal.Enabled = En
    End Sub

    ''' <summary>
    ''' Unlike the calibration, cascade and pumps buttons, the trend button has no privilege check.
    ''' </summary>
    Private Sub btnTrend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTrend.Click
        picScrLbl.Image = btnTrend.Image
        ChangeScreen(E_CurrentScreenValue.TredScn)
    End Sub

End Class
