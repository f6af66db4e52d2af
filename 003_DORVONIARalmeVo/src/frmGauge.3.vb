Option Strict Off
Option Explicit On 
Imports System.Runtime.InteropServices
Imports System.Management
Imports B310CTRL

Partial Public Class frmGauge
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Accepts any value CInt can convert: a fractional value is rounded (to even on .5), and a
    ''' non-numeric one throws before m_UnitNumber changes.
    ''' </summary>
    Public Property UnitNumber() As Object
        Get
            UnitNumber = m_UnitNumber
        End Get
        Set(ByVal Value As Object)
            m_UnitNumber = CInt(Value)
        End Set
    End Property

    ''' <summary>
    ''' Same conversion rule as UnitNumber; the pair selects the loop in goLoops and the
    ''' database rows read by GetDBValue.
    ''' </summary>
    Public Property LoopNumber() As Object
        Get
            LoopNumber = m_LoopNumber
        End Get
        Set(ByVal Value As Object)
            m_LoopNumber = CInt(Value)
        End Set
    End Property

    Private Sub frmGauge_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strHigh As String
        Dim strLow As String
        Try
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.INFO, clsQUAVOVEXEventLogger.LogTargets.DATABASE, "frmGauge Load")
            End If
            ' Limits come back from GetDBValue as strings and are shown as they are, with no
            ' number formatting.
            strLow = GetDBValue(m_UnitNumber, m_LoopNumber, "SetpointLowLimit")
            strHigh = GetDBValue(m_UnitNumber, m_LoopNumber, "SetpointHighLimit")
            lblCVLowLim.Text = strLow
            lblCVHighLim.Text = strHigh

            ' For LpI2CSege loops the database limits are replaced by a fixed 0.0 to 100.0
            ' range and the captions become Low Range and High Range; these captions are
            ' literal English, not looked up through RM.Rs like the others.
            If goLoops(m_UnitNumber, m_LoopNumber).LoopType = clsB310Loop.LpType.LT_ANALOG Then
                strLow = CStr(0)
                lblCVLowLim.Text = "0.0"
                strHigh = CStr(100)
                lblCVHighLim.Text = "100.0"
                lblSetLow.Text = "Low Range"
                lblSetHigh.Text = "High Range"
            End If

            ' AddBackButton later places Panel3 from Me.Width and Me.Height, so the form's
            ' size at that point decides where the back panel lands; keep it after
            ' PositionScreen.
            Call PositionScreen(Me)
            SetupControls()
            ShowGains()
            ShowLimits()
            ShowDecPlaces()
            ShowPWM()

            AddBackButton()
            ShowAddDelButton()
            ' The mode is applied last, after every control has been set up.
            iCtlMode = goLoops(m_UnitNumber, m_LoopNumber).ControlMode
            ChangeCtlMode(iCtlMode)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "ERROR:Gauge-Load")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.DATABASE, ex.Message & ex.StackTrace)
            End If
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Localizes and styles the mode and gas buttons and the labels; cmdFoam, cmdWetOn and
    ''' cmdWetOff get font and alignment here but no text.
    ''' </summary>
    Private Sub SetupControls()
        Try
            cmdOFF.Font = s16Font
            cmdAuto.Font = s16Font
            cmdManual.Font = s16Font
            cmdFoam.Font = s16Font
            cmdWetOn.Font = s16Font
            cmdWetOff.Font = s16Font
            cmdO2Enrh.Font = s16Font
            cmd4Gas.Font = s16Font
            cmdSparge.Font = s16Font

            cmdOFF.TextAlign = ContentAlignment.MiddleCenter
            cmdAuto.TextAlign = ContentAlignment.MiddleCenter
            cmdManual.TextAlign = ContentAlignment.MiddleCenter
            cmdFoam.TextAlign = ContentAlignment.MiddleCenter
            cmdWetOn.TextAlign = ContentAlignment.MiddleCenter
            cmdWetOff.TextAlign = ContentAlignment.MiddleCenter
            cmdO2Enrh.TextAlign = ContentAlignment.MiddleCenter
            cmd4Gas.TextAlign = ContentAlignment.MiddleCenter
            cmdSparge.TextAlign = ContentAlignment.MiddleCenter

            ' Each caption is whatever RM.Rs returns for its key, so all screen language
            ' follows RM.
            cmdOFF.Text = RM.Rs("OFF")
            cmdAuto.Text = RM.Rs("AUTO")
            cmdManual.Text = RM.Rs("MAN")
            cmdO2Enrh.Text = RM.Rs("O2EN")
            cmd4Gas.Text = RM.Rs("4GAS")
            cmdSparge.Text = RM.Rs("SPRG")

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
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "ERROR:SetupControls")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.DATABASE, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Builds the back button at run time: a 60 by 70 panel inside Panel3 holding a 50 by 60
    ''' button. Each call adds another panel and button, so it is called once, from Load.
    ''' </summary>
    Private Sub AddBackButton()
        Try
            Dim PBck As New System.Windows.Forms.Panel
            Dim btn_Back As New System.Windows.Forms.Button

            ' Panel3 is pinned 5 pixels in from the form's right edge and 10 up from its
            ' bottom, measured against the outer Width and Height.
            Panel3.Left = Me.Width - Panel3.Width - 5
            Panel3.Top = (Me.Height - Panel3.Height - 10)

            PBck.Width = 60
            PBck.Height = 70
            ' PBck sits in Panel3's bottom-right corner; for a 200 by 100 Panel3 it lands at
            ' Left 140, Top 30, and the button at its top-left leaves a 10 pixel margin to the
            ' right and below.
            PBck.Left = Panel3.Width - PBck.Width
            PBck.Top = Panel3.Height - PBck.Height

            btn_Back.Left = 0
            btn_Back.Top = 0
            btn_Back.Width = 50
            btn_Back.Height = 60
            btn_Back.Font = sFont
            btn_Back.ForeColor = clrCmdFore
            btn_Back.BackColor = clrCmdBack
            btn_Back.TextAlign = ContentAlignment.MiddleCenter
            btn_Back.Text = "<<<"

            ' The button exists only at run time, so its Click is wired here with AddHandler
            ' instead of a Handles clause.
            AddHandler btn_Back.Click, AddressOf BackBtnHandler_Click

            PBck.Controls.Add(btn_Back)
            Panel3.Controls.Add(PBck)
            ' The whole panel, back button included, starts hidden and only shows once
            ' Panel3.Visible is set to True.
            Panel3.Visible = False
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "ERROR:Gauge-Load")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.DATABASE, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Shows the reset button, label and text box for the running total only when the loop's
    ''' LoopType is 6, and hides all three otherwise; cmdDel is hidden in every case.
    ''' </summary>
    Private Sub ShowAddDelButton()
        Try
            cmdDel.Visible = False
            If (goLoops(m_UnitNumber, m_LoopNumber).LoopType = 6) Then
                ' Manage Total button properties
                cmdRstTotal.Font = sFont
                cmdRstTotal.ForeColor = clrCmdFore
                cmdRstTotal.BackColor = clrCmdBack
                cmdRstTotal.TextAlign = ContentAlignment.MiddleCenter
                ' The caption comes from RM.Rs; txtTotal is made visible below but its value
                ' is not filled here.
                cmdRstTotal.Text = RM.Rs("RSTT")
                cmdRstTotal.Visible = True

                'Manage Total Label and textbox
                lblTotal.Visible = True
                lblTotal.Text = RM.Rs("TOTSL")
                txtTotal.Visible = True
            Else
                cmdRstTotal.Visible = False
                lblTotal.Visible = False
                txtTotal.Visible = False
            End If
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "ERROR:ShowADDDelBtn")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.DATABASE, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Closing the form is the back button's only action; Close raises the usual closing events
    ''' before the form goes away.
    ''' </summary>
    Private Sub BackBtnHandler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "ERROR:Gauge-BackBtn")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.DATABASE, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Paints iValue, a percentage, as a MediumBlue bar filling up from the bottom of panel1,
    ''' and paints the part above it in the panel's BackColor so a smaller value wipes out a
    ''' larger earlier bar. Drawing goes through CreateGraphics, so a repaint of the panel
    ''' erases it and the caller must draw again.
    ''' </summary>
    Public Sub UpdateBar(ByVal panel1 As Panel, ByVal iValue As Integer)
        ' To show PWM value 
        Try
            Dim NewY As Single = 0
            Dim NewX As Single = 0
            Dim NewY1 As Single = 0
            Dim NewX1 As Single = 0
            Dim StartY As Single = 0
            Dim StartX As Single = 0
            Dim StartY1 As Single = 0
            Dim StartX1 As Single = 0
            Dim bh As Pen
            Dim MyPen As Pen
            bh = New Pen(panel1.BackColor)
            MyPen = New Pen(Color.MediumBlue)

            ' Both pens are twice the panel width and drawn along x = 0, so half of each
            ' stroke falls outside the panel and the visible half covers its full width.
            MyPen.Width = panel1.Width * 2
            bh.Width = panel1.Width * 2
            ' Scales the percentage to the usable height of Height - 4 pixels, and the Double
            ' result is rounded back into the Integer; for Height 104 and iValue 50 this gives
            ' 50.
            If iValue <> 0 Then iValue = ((panel1.Height - 4) * iValue) / 100
            StartX = 0
            StartY = StartX
            ' Continuing the example, the blue line runs from y = 50 to y = 100, the lower
            ' half of the usable height; the bottom 4 pixels are never painted.
            NewY = (panel1.Height - 4) - iValue

            NewX = (panel1.Height - 4)
            Dim g As System.Drawing.Graphics
            StartX1 = StartX
            StartY1 = StartX
            NewY1 = 0
            ' The background line runs from y = 0 down to the top of the blue bar, y = 50 in
            ' the example, clearing what a higher earlier value left there.
            NewX1 = NewY1 + ((panel1.Height - 4) - iValue)
            g = panel1.CreateGraphics
            g.DrawLine(MyPen, StartX, NewY, StartY, NewX)
            g.DrawLine(bh, StartX1, NewY1, StartY1, NewX1)
            MyPen.Dispose()
            bh.Dispose()
            g.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "ERROR:Gauge-UpdateBar")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.DATABASE, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Paints a Red bar on panel1 from Height * iValue / 100 down to the bottom, so the red
    ''' length is (100 - iValue) percent of the height; for Height 200 and iValue 25 it runs
    ''' from y = 50 to y = 200. Unlike UpdateBar it uses the full height and paints no
    ''' background, so red from an earlier, longer bar stays until the panel repaints.
    ''' </summary>
    Public Sub UpdateBar1(ByVal panel1 As Panel, ByVal iValue As Integer)
        ' To show PWM value 
        Try
            Dim NewY As Single = 0
            Dim NewX As Single = 0
            Dim NewY1 As Single = 0
            Dim NewX1 As Single = 0
            Dim StartY As Single = 0
            Dim StartX As Single = 0
            Dim StartY1 As Single = 0
            Dim StartX1 As Single = 0
            Dim bh As Pen
            Dim MyPen As Pen
            bh = New Pen(panel1.BackColor)
            MyPen = New Pen(Color.Red)

            MyPen.Width = panel1.Width * 2
            bh.Width = panel1.Width * 2
            StartX = 0
            StartY = StartX
            NewY = (panel1.Height * iValue) / 100

            NewX = (panel1.Height)

            Dim g As System.Drawing.Graphics
            StartX1 = StartX
            StartY1 = StartX
            NewY1 = 0
            NewX1 = NewY1 + (100 - iValue)
            g = panel1.CreateGraphics
            g.DrawLine(MyPen, StartX, NewY, StartY, NewX)
            MyPen.Dispose()
            bh.Dispose()
            g.Dispose()
        Catch ex As Exception
            ' As everywhere on this form, an error here opens a modal message box and is
            ' logged, so each failing call holds the operator until the box is dismissed.
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "ERROR:Gauge-UpdateBar1")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.DATABASE, ex.Message & ex.StackTrace)
        Finally
        End Try
    End Sub

End Class
