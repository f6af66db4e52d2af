' Gauge window for one control loop, chosen by the unit and loop numbers that are set through the
' two properties before the form loads. On load it reads the setpoint limits with GetDBValue and
' shows them. For RDP loops it replaces them with a fixed 0 to 100 range. It then runs the layout
' and display routines in sequence, builds a hidden back button that closes the form, and applies
' the loop's stored control mode. The public UpdateBar and UpdateBar1 paint a percentage as a
' vertical line across a panel. Every method catches its own exceptions, shows a message box with
' the stack trace, and logs to file and event viewer when EvLogger exists.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports System.Management

Partial Public Class frmGauge
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Typed Object and stored in m_UnitNumber. It must be set before the form loads, because Load
    ''' and ShowAddDelButton use it with LoopNumber to index goLoops and GetDBValue.
    ''' </summary>
    Public Property UnitNumber() As Object
        Get
            UnitNumber = m_UnitNumber
        End Get
        Set(ByVal Value As Object)
            m_UnitNumber = Value
        End Set
    End Property

    ''' <summary>
    ''' Paired with UnitNumber; the two together are the key for every loop setting this form reads.
    ''' </summary>
    Public Property LoopNumber() As Object
        Get
            LoopNumber = m_LoopNumber
        End Get
        Set(ByVal Value As Object)
            m_LoopNumber = Value
        End Set
    End Property


    ''' <summary>
    ''' Any exception stops the remaining setup steps. The catch absorbs it and does not rethrow, so
    ''' the form still opens with whatever was set up before the failure.
    ''' </summary>
    Private Sub frmGauge_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sAlarmLow, sAlarmHigh As String
        Try

            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Debug, clsQUAVOVEXEventLogger.LogTargets.File Or clsQUAVOVEXEventLogger.LogTargets.EventViewer, "frmGauge Load")

            ' The limits come back as strings and are shown unchanged on the two limit labels.
            sAlarmLow = GetDBValue(m_UnitNumber, m_LoopNumber, "SetpointLowLimit")
            sAlarmHigh = GetDBValue(m_UnitNumber, m_LoopNumber, "SetpointHighLimit")
            lblCVLowLim.Text = sAlarmLow
            lblCVHighLim.Text = sAlarmHigh
            ' For RDP loops the stored limits are replaced by a fixed 0 to 100 span, and the
            ' setpoint captions switch to range wording. Option Strict Off lets the integers 0 and
            ' 100 go into the string variables.
            If goLoops(m_UnitNumber, m_LoopNumber).LoopType = clsB310Loop.LpType.RDP_Loop Then
                sAlarmLow = 0
                lblCVLowLim.Text = "0.0"
                sAlarmHigh = 100
                lblCVHighLim.Text = "100.0"
                lblSetLow.Text = "Low Range"
                lblSetHigh.Text = "High Range"
            End If

            ' AddBackButton reads the form's Width and Height, so the form's size at this point
            ' decides where Panel3 lands.
            PositionScreen(Me)
            SetupControls()
            ShowGains()
            ShowLimits()
            ShowDecPlaces()
            ShowPWM()
            AddBackButton()
            ShowAddDelButton()
            ' iCtlMode is a field outside this method. It is loaded from the loop's ControlMode
            ' and handed to ChangeCtlMode last, once all the other controls have been prepared.
            iCtlMode = goLoops(m_UnitNumber, m_LoopNumber).ControlMode


            ChangeCtlMode(iCtlMode)
        Catch Exception As Exception

            ' Shows the message and stack trace, then logs them if a logger exists.
            MsgBox(Exception.Message & vbNewLine & vbNewLine & Exception.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "ERROR:Gauge-Load")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Error, clsQUAVOVEXEventLogger.LogTargets.File Or clsQUAVOVEXEventLogger.LogTargets.EventViewer, Exception.Message & Exception.StackTrace)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Only five mode buttons get the large font, while eight buttons are centred. Captions are
    ''' looked up by short key through RM.Rs each time the form loads.
    ''' </summary>
    Private Sub SetupControls()
        Try

            cmdOFF.Font = s20Font
            cmdAuto.Font = s20Font
            cmdManual.Font = s20Font
            cmdO2Enrh.Font = s20Font
            cmd4Gas.Font = s20Font


            cmdOFF.TextAlign = ContentAlignment.MiddleCenter
            cmdAuto.TextAlign = ContentAlignment.MiddleCenter
            cmdManual.TextAlign = ContentAlignment.MiddleCenter
            cmdFoam.TextAlign = ContentAlignment.MiddleCenter
            cmdWetOn.TextAlign = ContentAlignment.MiddleCenter
            cmdWetOff.TextAlign = ContentAlignment.MiddleCenter
            cmdO2Enrh.TextAlign = ContentAlignment.MiddleCenter
            cmd4Gas.TextAlign = ContentAlignment.MiddleCenter

            cmdOFF.Text = RM.Rs("OFF")
            cmdAuto.Text = RM.Rs("AUTO")
            cmdManual.Text = RM.Rs("MAN")
            cmdO2Enrh.Text = RM.Rs("O2EN")
            cmd4Gas.Text = RM.Rs("4GAS")
            lblSetpoint.Text = RM.Rs("SP")
            lblSet.Text = RM.Rs("SET")
            lblCV.Text = RM.Rs("PV")
            lblOut.Text = RM.Rs("OUT")
            lblControlMode.Text = RM.Rs("CM")
            lblCycle.Text = RM.Rs("CCMC")
            lblCyTime.Text = RM.Rs("CCTM")
            lblOffTime.Text = RM.Rs("CCOF")
            cmdAlarmSettings.Text = RM.Rs("ALSET")
            cmdAlarmSettings.BackColor = clrCmdBack
            cmdAlarmSettings.ForeColor = clrCmdFore
        Catch Exception As Exception
            MsgBox(Exception.Message & vbNewLine & vbNewLine & Exception.StackTrace, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR:SetupControls")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Error, clsQUAVOVEXEventLogger.LogTargets.File Or clsQUAVOVEXEventLogger.LogTargets.EventViewer, Exception.Message & Exception.StackTrace)

        Finally


        End Try
    End Sub

    ''' <summary>
    ''' Builds the back button at runtime inside Panel3 and anchors Panel3 to the form's
    ''' bottom-right corner, 5 pixels from the right and 10 from the bottom. Panel3 is hidden at the
    ''' end, so the button shows only once other code makes Panel3 visible.
    ''' </summary>
    Private Sub AddBackButton()
        Try
            Dim pnlBackBtn As New Panel
            Dim btnBackBtn As New Button

            Panel3.Left = Width - Panel3.Width - 5
            Panel3.Top = Height - Panel3.Height - 10


            pnlBackBtn.Width = 60
            pnlBackBtn.Height = 70
            ' The 60 by 70 panel sits flush with Panel3's bottom-right corner. The 50 by 60 button
            ' at its origin leaves a 10 pixel gap to its right and below it.
            pnlBackBtn.Left = Panel3.Width - pnlBackBtn.Width
            pnlBackBtn.Top = Panel3.Height - pnlBackBtn.Height

            btnBackBtn.Left = 0
            btnBackBtn.Top = 0
            btnBackBtn.Width = 50
            btnBackBtn.Height = 60
            btnBackBtn.Font = sFont
            btnBackBtn.ForeColor = clrCmdFore
            btnBackBtn.BackColor = clrCmdBack
            btnBackBtn.TextAlign = ContentAlignment.MiddleCenter
            btnBackBtn.Text = "<<<"
            ' Clicking the button closes the form through BackBtnHandler_Click.
            AddHandler btnBackBtn.Click, AddressOf BackBtnHandler_Click
            pnlBackBtn.Controls.Add(btnBackBtn)
            Panel3.Controls.Add(pnlBackBtn)
            Panel3.Visible = False
        Catch Exception As Exception

            MsgBox(Exception.Message & vbNewLine & vbNewLine & Exception.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "ERROR:Gauge-Load")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Error, clsQUAVOVEXEventLogger.LogTargets.File Or clsQUAVOVEXEventLogger.LogTargets.EventViewer, Exception.Message & Exception.StackTrace)

        Finally
        End Try
    End Sub
    ''' <summary>
    ''' cmdDel is always hidden here. The totaliser button, label and text box appear only for
    ''' Cal_MFC loops with a positive PumpCalFlowRate; otherwise all three are hidden.
    ''' </summary>
    Private Sub ShowAddDelButton()
        Try
            cmdDel.Visible = False


            ' VB's And evaluates both sides, so goLoops is indexed twice whatever the flow rate.
            If goLoops(m_UnitNumber, m_LoopNumber).PumpCalFlowRate > 0 And goLoops(m_UnitNumber, m_LoopNumber).LoopType = clsB310Loop.LpType.Cal_MFC Then
                cmdRstTotal.Font = s20Font
                cmdRstTotal.ForeColor = clrCmdFore
                cmdRstTotal.BackColor = clrCmdBack
                cmdRstTotal.TextAlign = ContentAlignment.MiddleCenter
                cmdRstTotal.Text = RM.Rs("RSTT")
                cmdRstTotal.Visible = True
                lblTotal.Visible = True
                lblTotal.Text = RM.Rs("TOTSL")
                txtTotal.Visible = True

            Else
                cmdRstTotal.Visible = False
                lblTotal.Visible = False
                txtTotal.Visible = False
            End If

        Catch Exception As Exception

            MsgBox(Exception.Message & vbNewLine & vbNewLine & Exception.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "ERROR:ShowADDDelBtn")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Error, clsQUAVOVEXEventLogger.LogTargets.File Or clsQUAVOVEXEventLogger.LogTargets.EventViewer, Exception.Message & Exception.StackTrace)

        Finally
        End Try
    End Sub

    Private Sub BackBtnHandler_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Me.Close()
        Catch Exception As Exception

            MsgBox(Exception.Message & vbNewLine & vbNewLine & Exception.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "ERROR:Gauge-BackBtn")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Error, clsQUAVOVEXEventLogger.LogTargets.File Or clsQUAVOVEXEventLogger.LogTargets.EventViewer, Exception.Message & Exception.StackTrace)

        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Draws a percentage, 0 to 100 expected, as a blue fill rising from 4 pixels above the panel
    ''' bottom, and erases the part above it with the panel's back colour. Drawing goes straight to
    ''' the panel through CreateGraphics, so a repaint of the panel wipes it until the next call.
    ''' </summary>
    Public Sub UpdateBar(ByVal panel1 As Panel, ByVal iValue As Integer)
        Try
            Dim X As Single = 0
            Dim Y As Single = 0
            Dim W As Single = 0
            Dim z As Single = 0
            Dim x2 As Single = 0
            Dim y2 As Single = 0
            Dim vHeight As Single = 0
            Dim vHeight2 As Single = 0
            Dim myPen As System.Drawing.Pen
            Dim myPen2 As System.Drawing.Pen
            Dim myGraphics As System.Drawing.Graphics

            myPen = New System.Drawing.Pen(panel1.BackColor)
            myPen2 = New System.Drawing.Pen(Color.MediumBlue)
            ' Both lines are drawn at x = 0, and a pen twice the panel width centred there covers
            ' the whole panel width.
            myPen2.Width = panel1.Width * 2
            myPen.Width = panel1.Width * 2
            If iValue <> 0 Then
                ' Scales the percentage to pixels over the usable height of Height minus 4. For
                ' example, Height 104 and iValue 50 give (100 × 50) / 100 = 50. The Double result
                ' is rounded back into the Integer.
                iValue = ((panel1.Height - 4) * iValue) / 100
            End If
            X = 0
            Y = X
            W = panel1.Height - 4 - iValue
            z = panel1.Height - 4
            x2 = X
            y2 = X
            vHeight2 = 0
            vHeight = vHeight2 + (panel1.Height - 4 - iValue)
            myGraphics = panel1.CreateGraphics()
            ' With Height 104 and value 50, blue runs from y = 50 down to y = 100. The back colour
            ' then runs from y = 0 to y = 50, clearing any taller bar drawn before.
            myGraphics.DrawLine(myPen2, X, W, Y, z) 'Draw line to screen.
            myGraphics.DrawLine(myPen, x2, vHeight2, y2, vHeight)
            myPen2.Dispose()
            myPen.Dispose()
            myGraphics.Dispose()

        Catch Exception As Exception

            MsgBox(Exception.Message & vbNewLine & vbNewLine & Exception.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "ERROR:Gauge-UpdateBar")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Error, clsQUAVOVEXEventLogger.LogTargets.File Or clsQUAVOVEXEventLogger.LogTargets.EventViewer, Exception.Message & Exception.StackTrace)

        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Red variant that uses the full panel height with no 4 pixel margin. It draws only the red
    ''' segment and no erasing line, so earlier marks stay until the panel repaints.
    ''' </summary>
    Public Sub UpdateBar1(ByVal panel1 As Panel, ByVal iValue As Integer)
        Try
            Dim X As Single = 0
            Dim Y As Single = 0
            Dim W As Single = 0
            Dim z As Single = 0
            Dim x2 As Single = 0
            Dim y2 As Single = 0
            Dim vHeight As Single = 0
            Dim vHeight2 As Single = 0
            Dim myPen As System.Drawing.Pen
            Dim myPen2 As System.Drawing.Pen
            Dim myGraphics As System.Drawing.Graphics

            myPen = New System.Drawing.Pen(panel1.BackColor)
            myPen2 = New System.Drawing.Pen(Color.Red)
            myPen2.Width = panel1.Width * 2
            myPen.Width = panel1.Width * 2

            X = 0
            Y = X
            ' The red line runs from iValue percent of the height down to the bottom. For example,
            ' Height 200 and iValue 30 give W = 60, so red covers y = 60 to 200, the lower 70
            ' percent.
            W = panel1.Height * iValue / 100
            z = panel1.Height
            x2 = X
            y2 = X
            vHeight2 = 0
            vHeight = vHeight2 + (100 - iValue)
            myGraphics = panel1.CreateGraphics()
            myGraphics.DrawLine(myPen2, X, W, Y, z) 'Draw line to screen.
            myPen2.Dispose()
            myPen.Dispose()
            myGraphics.Dispose()

        Catch Exception As Exception

            MsgBox(Exception.Message & vbNewLine & vbNewLine & Exception.StackTrace, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "ERROR:Gauge-UpdateBar1")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Error, clsQUAVOVEXEventLogger.LogTargets.File Or clsQUAVOVEXEventLogger.LogTargets.EventViewer, Exception.Message & Exception.StackTrace)

        Finally
        End Try


    End Sub

End Class
