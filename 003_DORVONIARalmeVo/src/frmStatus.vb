' Shows an always-on-top status window for a control bus, its four controllers and a data logger,
' and lets the operator adjust some bus timings. The caller assigns CtrlBus and DLogger, and the
' CtrlBus setter caches the four controller references that the rest of the form reads. On load
' the current bus settings are copied into fields and matched to the drop-down lists. A timer then
' polls the objects on each tick and repaints the labels and their colours. The drop-down and
' button handlers write changed settings back to the bus or to controller 0.
Imports B310CTRL
Partial Public Class frmStatus
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Runs once when the form is first shown and reads the bus and controller 0 directly, so
    ''' CtrlBus must be assigned before then. Setting cmbRate.SelectedIndex raises
    ''' cmbRate_SelectedIndexChanged, which sets the Timer1 interval and enables it, so status
    ''' polling starts from here.
    ''' </summary>
    Private Sub frmStatus_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Set the location of the window
        Top = 0
        Left = 0
        TopMost = True
        ' True means the expanded 500 by 300 layout; btnExpCol_Click flips it along with the size.
        mWindowState = True
        Width = 500
        Height = 300

        'Initialize the order of the input rate drop down window
        cmbRate.SelectedIndex = 1

        'Store the initial control rates for comparison and locate in drop down
        mCBRate = mobjCtrlBus.CtrlBusRefreshTime
        ' These cached values are filled before the drop-downs are positioned, because each
        ' SelectedIndex assignment below fires a handler that writes to the bus only when the item
        ' differs from the cached value.
        mCTRate = mobjCtrlBus.ControlThreadRate
        mCommDly = mobjCtrlBus.CommReadDelay
        mScadaPri = mobjCtrlr(0).SCADAPriority

        ' Finds the list entry whose text equals the current value, compared as strings. For
        ' example, a refresh time of 100 selects the item "100", and the handler then sees 100 =
        ' 100 and sends nothing. If no entry matches, the selection is left unchanged.
        For index As Integer = 0 To cmbCBRate.Items.Count - 1
            If cmbCBRate.Items.Item(index) = CStr(mCBRate) Then
                cmbCBRate.SelectedIndex = index
                Exit For
            End If
        Next

        For index As Integer = 0 To cmbCTRate.Items.Count - 1
            If cmbCTRate.Items.Item(index) = CStr(mCTRate) Then
                cmbCTRate.SelectedIndex = index
                Exit For
            End If
        Next

        For index As Integer = 0 To cmbCommWait.Items.Count - 1
            If cmbCommWait.Items.Item(index) = CStr(mCommDly) Then
                cmbCommWait.SelectedIndex = index
                Exit For
            End If
        Next

        ' Maps the priority text to a list position: "Highest" is 2, "Above Normal" is 1, and any
        ' other text falls to 0. Changing the index fires cmbThrdPri_SelectedIndexChanged, which
        ' writes the selected item back to controller 0.
        If mScadaPri = "Highest" Then
            cmbThrdPri.SelectedIndex = 2
        ElseIf mScadaPri = "Above Normal" Then
            cmbThrdPri.SelectedIndex = 1
        Else
            cmbThrdPri.SelectedIndex = 0
        End If
    End Sub

    Private mWindowState As Boolean
    Private mobjCtrlBus As clsB310ControlBus
    ''' <summary>
    ''' Holds four controller references, indexes 0 to 3, filled by the CtrlBus setter.
    ''' </summary>
    Private mobjCtrlr(3) As clsB310Controller
    ''' <summary>
    ''' mCBRate, mCTRate and mCommDly mirror the last values sent to the bus, so the drop-down
    ''' handlers can skip unchanged selections.
    ''' </summary>
    Private mCBRate As Integer
    Private mCTRate As Integer
    Private mCommDly As Integer
    Private mScadaPri As String
    Private mobjDLogger As clsDataLogger

    ''' <summary>
    ''' The program's data logger, whose thread state and log count the status shows.
    ''' </summary>
    Public Property DLogger() As clsDataLogger
        Get
            Return mobjDLogger
        End Get
        Set(ByVal newValue As clsDataLogger)
            mobjDLogger = newValue
        End Set
    End Property

    ''' <summary>
    ''' Assigning a bus also copies its first four controllers into mobjCtrlr; assigning Nothing
    ''' leaves the earlier references in the array.
    ''' </summary>
    Public Property CtrlBus() As clsB310ControlBus
        Get
            Return mobjCtrlBus
        End Get
        Set(ByVal newValue As clsB310ControlBus)
            mobjCtrlBus = newValue
            If Not mobjCtrlBus Is Nothing Then
                For index As Integer = 0 To 3
                    mobjCtrlr(index) = mobjCtrlBus.Controllers(index)
                Next
            End If
        End Set
    End Property

    ''' <summary>
    ''' Toggles between the full 500 by 300 panel and a 60 by 56 size, each time re-pinned to the
    ''' top-left corner and kept topmost. The button text names the action the next click performs.
    ''' </summary>
    Private Sub btnExpCol_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExpCol.Click
        If mWindowState Then
            'set the location of the window
            Top = 0
            Left = 0
            TopMost = True
            mWindowState = False
            Width = 60
            Height = 56
            btnExpCol.Text = "Expand"
        Else
            'Set the location of the window
            Top = 0
            Left = 0
            TopMost = True
            mWindowState = True
            Width = 500
            Height = 300
            btnExpCol.Text = "Collapse"
        End If
    End Sub

    ''' <summary>
    ''' Fires at the interval chosen in cmbRate, refreshes the clock label, and then either repaints
    ''' all status labels or reports that no bus is assigned.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        lblClock.Text = CStr(Now)
        If Not mobjCtrlBus Is Nothing Then
            UpdateStatus()
        Else
            NoCtrlBus()
        End If
    End Sub

    ''' <summary>
    ''' Polls the bus, each controller and the data logger and maps each flag to text and a colour.
    ''' Running or active shows green and idle or inactive shows red. A message count shows black
    ''' when its controller is not processing that message type.
    ''' </summary>
    Private Sub UpdateStatus()

        Dim cStat As String
        Dim rStat As String
        Dim mStat As System.Drawing.Color
        Dim mCnt As Long
        Dim aStat As System.Drawing.Color
        Dim aCnt As Long
        Dim cSt As System.Drawing.Color
        Dim rSt As System.Drawing.Color
        Dim passCount As Long
        Dim thrdCount As Long

        'Map the Control Bus status to the labels
        lblStatus.Text = "Control Bus Object Created"
        ' The bus communication thread flag alone decides the bus status label.
        If CBool(mobjCtrlBus.CommThreadStatus) = True Then
            lblCBThrdStat.ForeColor = System.Drawing.Color.LimeGreen
            lblCBThrdStat.Text = "Running"
        Else
            lblCBThrdStat.ForeColor = System.Drawing.Color.Red
            lblCBThrdStat.Text = "Idle"
        End If

        'Map the controller information to the screen
        For ndx As Integer = 0 To 3
            If Not mobjCtrlr Is Nothing Then
                ' rSt colours the Active/InActive label, and cSt colours the Running/Idle label.
                If mobjCtrlr(ndx).Active = True Then
                    cStat = "Active"
                    rSt = System.Drawing.Color.LimeGreen
                Else
                    cStat = "InActive"
                    rSt = System.Drawing.Color.Red
                End If

                If mobjCtrlr(ndx).ControlThreadStat = True Then
                    rStat = "Running"
                    cSt = System.Drawing.Color.LimeGreen
                Else
                    rStat = "Idle"
                    cSt = System.Drawing.Color.Red
                End If

                If mobjCtrlr(ndx).ProcModStat = True Then
                    mStat = System.Drawing.Color.LimeGreen
                Else
                    mStat = System.Drawing.Color.Black
                End If
                mCnt = mobjCtrlr(ndx).ModMsgCount
                ' The module thread count is read for every controller, but only controller 0's
                ' value is shown, in lblModThrdCount.
                thrdCount = mobjCtrlr(ndx).ModThreadCount

                If mobjCtrlr(ndx).ProcAFSStat = True Then
                    aStat = System.Drawing.Color.LimeGreen
                Else
                    aStat = System.Drawing.Color.Black
                End If
                aCnt = mobjCtrlr(ndx).AFSMsgCount

                passCount = mobjCtrlr(ndx).ControlPassCount

                ' Each controller has its own fixed set of labels, so the index picks which set
                ' receives the values gathered above.
                Select Case ndx
                    Case 0
                        lblC0St.Text = cStat
                        lblC0St.ForeColor = rSt
                        lblC0Run.Text = rStat
                        lblC0Run.ForeColor = cSt
                        lblC0Cnt.Text = CStr(passCount)
                        lblC0Mod.Text = CStr(mCnt)
                        lblC0Mod.ForeColor = mStat
                        lblC0AFS.Text = CStr(aCnt)
                        lblC0AFS.ForeColor = aStat
                        lblModThrdCount.Text = CStr(thrdCount)
                    Case 1
                        lblC1St.Text = cStat
                        lblC1St.ForeColor = rSt
                        lblC1Run.Text = rStat
                        lblC1Run.ForeColor = cSt
                        lblC1Cnt.Text = CStr(passCount)
                        lblC1Mod.Text = CStr(mCnt)
                        lblC1Mod.ForeColor = mStat
                        lblC1AFS.Text = CStr(aCnt)
                        lblC1AFS.ForeColor = aStat
                    Case 2
                        lblC2St.Text = cStat
                        lblC2St.ForeColor = rSt
                        lblC2Run.Text = rStat
                        lblC2Run.ForeColor = cSt
                        lblC2Cnt.Text = CStr(passCount)
                        lblC2Mod.Text = CStr(mCnt)
                        lblC2Mod.ForeColor = mStat
                        lblC2AFS.Text = CStr(aCnt)
                        lblC2AFS.ForeColor = aStat
                    Case 3
                        lblC3St.Text = cStat
                        lblC3St.ForeColor = rSt
                        lblC3Run.Text = rStat
                        lblC3Run.ForeColor = cSt
                        lblC3Cnt.Text = CStr(passCount)
                        lblC3Mod.Text = CStr(mCnt)
                        lblC3Mod.ForeColor = mStat
                        lblC3AFS.Text = CStr(aCnt)
                        lblC3AFS.ForeColor = aStat
                End Select
            Else
                ' This branch clears only the state, run and pass count labels; the message count
                ' labels keep their last text.
                Select Case ndx
                    Case 0
                        lblC0St.Text = ""
                        lblC0Run.Text = ""
                        lblC0Cnt.Text = ""
                    Case 1
                        lblC1St.Text = ""
                        lblC1Run.Text = ""
                        lblC1Cnt.Text = ""
                    Case 2
                        lblC2St.Text = ""
                        lblC2Run.Text = ""
                        lblC2Cnt.Text = ""
                    Case 3
                        lblC3St.Text = ""
                        lblC3Run.Text = ""
                        lblC3Cnt.Text = ""
                End Select
            End If
        Next

        'Map the data logger thread to its labels
        If Not mobjDLogger Is Nothing Then
            ' When no logger is assigned this block is skipped, and its labels keep whatever they
            ' last showed.
            If mobjDLogger.LogThrdStat = True Then
                lblDLgStat.ForeColor = System.Drawing.Color.LimeGreen
                lblDLgStat.Text = "Running"
            Else
                lblDLgStat.ForeColor = System.Drawing.Color.Red
                lblDLgStat.Text = "Idle"
            End If
            lblDLgCnt.Text = CStr(mobjDLogger.LogCount)
        End If
    End Sub

    Private Sub NoCtrlBus()
        ' Clears the bus thread label only; the controller and logger labels keep their last
        ' values because UpdateStatus does not run.
        lblStatus.Text = "No Control Bus Object Found"
        lblCBThrdStat.Text = ""
    End Sub

    Private Sub cmbRate_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbRate.SelectedIndexChanged
        'Set the interval to the selected entry
        Timer1.Enabled = False
        ' The timer is stopped while its interval changes and restarted afterwards. The list items
        ' are read as milliseconds, so an entry of "500" repaints twice a second. A Windows Forms
        ' timer rejects an interval below 1.
        Timer1.Interval = CInt(cmbRate.SelectedItem)
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Runs Control.exe with the date/time argument to open the system date and time settings;
    ''' Shell returns without waiting for it.
    ''' </summary>
    Private Sub cmdClock_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClock.Click
        'open the clock editor
        Shell("Control.exe date/time", AppWinStyle.NormalFocus)
    End Sub

    ''' <summary>
    ''' Starts an external clock program from a fixed path; if the file is missing, Shell raises an
    ''' exception.
    ''' </summary>
    Private Sub btnNBClock_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNBClock.Click
        'open the quavovex clock application
        Shell("C:\DORVONIA\ClockApp.exe", AppWinStyle.NormalFocus)
    End Sub

    ''' <summary>
    ''' Writes the control thread rate to the bus only when the chosen item differs from mCTRate, so
    ''' the selection made during load sends nothing. cmbCBRate and cmbCommWait follow the same
    ''' pattern for the refresh time and the read delay.
    ''' </summary>
    Private Sub cmbCTRate_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbCTRate.SelectedIndexChanged
        'if the values differ, set to new value
        If Not mCTRate = CInt(cmbCTRate.SelectedItem) Then
            mCTRate = CInt(cmbCTRate.SelectedItem)
            mobjCtrlBus.ControlThreadRate = mCTRate
        End If
    End Sub

    Private Sub cmbCBRate_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbCBRate.SelectedIndexChanged
        'if the values differ, set to new value
        If Not mCBRate = CInt(cmbCBRate.SelectedItem) Then
            mCBRate = CInt(cmbCBRate.SelectedItem)
            mobjCtrlBus.CtrlBusRefreshTime = mCBRate
        End If
    End Sub

    ''' <summary>
    ''' The button text holds the pause state. While it reads "Pause", a click pauses the bus
    ''' communication thread and shows "Resume", and the next click undoes both.
    ''' </summary>
    Private Sub cmdPause_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPause.Click
        'Set the control bus to pause (if the button says "Pause")
        'change the text to resume
        If cmdPause.Text = "Pause" Then
            cmdPause.Text = "Resume"
            mobjCtrlBus.PauseBusCommThread = True
        Else
            cmdPause.Text = "Pause"
            mobjCtrlBus.PauseBusCommThread = False
        End If
    End Sub

    Private Sub cmbCommWait_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbCommWait.SelectedIndexChanged
        'if the values differ, set to new value
        If Not mCommDly = CInt(cmbCommWait.SelectedItem) Then
            mCommDly = CInt(cmbCommWait.SelectedItem)
            mobjCtrlBus.CommReadDelay = mCommDly
        End If
    End Sub

    ''' <summary>
    ''' Unlike the rate handlers, this one writes on every change with no comparison, and only
    ''' controller 0 receives the value.
    ''' </summary>
    Private Sub cmbThrdPri_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbThrdPri.SelectedIndexChanged
        'only the scada thread can be set from here(low mod thread)
        'the others come from the config file read at app start-up, if changed
        'they are changed on the next re-start
        mScadaPri = CStr(cmbThrdPri.SelectedItem)
        mobjCtrlr(0).SCADAPriority = mScadaPri
    End Sub
End Class
