' Shows a unit's control loops as a nine-row table and opens a loop's gauge when a row is clicked.
' Each row shows the loop's name, present value, setpoint, output, mode, units and cascade. While
' the form is active and bHasHdw is set, Timer1 calls FillLoops to copy the unit's displayable
' loops from goLoops into the packed Loops array, then FillTable to draw nine of them starting at
' iRec. Each row's controls carry the loop number in Tag, or 255 for an empty row, and every row
' click goes through LoopButtonClick, which reads the row's button Tag. The scroll handlers move
' iRec and store it in MainForm.TopLoopNum so that ChangeUnitUpdate can restore it per unit. The
' timer is stopped on deactivate, hide and close, and TimerFlag keeps ticks from overlapping.
Option Strict Off
Option Explicit On
Public Class Formcolor
#Region "   Dim"
    'Contains the Loops of the current Unit to display on screen
    Public Structure stlp
        'Stuff about the loop
        Public LpNumber As Integer
        ''' <summary>
        ''' Copied from goLoops by FillLoops. FillTable tests for the value 5 together with OutADev
        ''' to turn some mode texts into "Off".
        ''' </summary>
        Public LoopType As Integer
        Public ControlMode As Integer
        Public InputType As Integer
        Public InputModule As Integer
        Public InputDevice As Integer 'holds device, so know display level for hydrogen or sweep flowmeter
        ''' <summary>
        ''' A value of -1 means the loop takes no cascade input. Any other value is used as an index
        ''' into goLoops to fetch the source loop's name for the cascade column.
        ''' </summary>
        Public CascadeFrom As Integer
        Public CurrVal As Double
        Public Setpoint As Double
        Public Outpercent As Double
        Public Units As String
        Public LpName As String
        ''' <summary>
        ''' FillLoops clears this in slots 0 to 15 before repacking, so slots past the last packed
        ''' loop show as blank rows.
        ''' </summary>
        Public Active As Boolean
        ''' <summary>
        ''' Output analog device number copied from goLoops.OutputADevice. FillTable compares it
        ''' with 0, 1 or 3, but only for loop type 5.
        ''' </summary>
        Public OutADev As Integer
        ''' <summary>
        ''' Copied from SupvShutDown. FillTable treats any nonzero value as true, and "ShutDn" then
        ''' replaces the mode text.
        ''' </summary>
        Public ShutDn As Integer
    End Structure

    Dim iClk As Integer = 0

    ''' <summary>
    ''' Set for the length of a Timer1 tick. A tick that starts while it is set exits at once, so
    ''' two refreshes never run over the shared Loops array together.
    ''' </summary>
    Dim TimerFlag As Boolean ' Flag to reentrant


    ''' <summary>
    ''' Button colours are read from the global settings when the form is built. InitDisplay and
    ''' ChangeUnitUpdate apply them later.
    ''' </summary>
    Dim clrCmdBack As Object = clrInnerButtonBack
    Dim clrCmdFore As Object = clrInnerButtonFore
    Dim clrCmdSelBack As Object = clrInnerButtonSelBack
    Dim clrcmdSelFore As Object = clrInnerButtonSelFore
    Dim clrAlmCmdBack As Object = System.Drawing.Color.Red
    Dim clrAlmCmdFore As Object = System.Drawing.Color.White

    ''' <summary>
    ''' First index is the unit (0 to 3). Second index is a packed slot (0 to 31) holding only the
    ''' loops FillLoops chose to show, in goLoops order, so a slot index is not a loop number.
    ''' </summary>
    Dim Loops(3, 31) As stlp

    ''' <summary>
    ''' Index of the packed slot shown in the top row. The scroll handlers change it,
    ''' ChangeUnitUpdate loads it from MainForm.TopLoopNum, and FillTable clamps a copy to 0..22.
    ''' </summary>
    Dim iRec As Integer

    Dim iPnl As Integer = 0
    ''' <summary>
    ''' Count of packed slots filled by the last FillLoops call. The down-scroll handlers use it to
    ''' stop iRec once the last loop reaches the bottom row.
    ''' </summary>
    Dim iNumDispLps As Integer

    Public Event OpenHardware()
#End Region

#Region "   Methods"
    ''' <summary>
    ''' Draws nine rows from packed slots iTopRec to iTopRec+8 of Loops for the unit. An inactive
    ''' slot, or an inactive controller, gives a blank row with Tag 255. Any other slot gets its
    ''' text and the loop number in every Tag. It only reads Loops, so FillLoops must run first for
    ''' the values to be current.
    ''' </summary>
    Sub FillTable(ByVal iunit As Integer) ' Calls all other routines of screen
        ' iUnit is the unit number
        ' iRec is the record number (iRec equals iLoop - 4) - the variable for the screen scrolls

        Dim k As Integer
        Dim i As Integer
        Dim iLpNum As Integer
        Dim iBtnNum As Integer
        Dim iTopRec As Integer
        Dim iOutCasted As Integer 'used to Set laCas
        Dim strLpNme As String
        Dim strOutCasted As String 'used to Set laCas
        Dim strCntl As String

        ' Re-FillData with top rec

        i = 0
        iLpNum = 0
        iBtnNum = 0
        strOutCasted = ""
        strCntl = ""
        ' iRec is copied and clamped here rather than changed in place. The largest top row, 22,
        ' plus the 8 rows below it gives slot 30, which stays inside the second bound of 31.
        ' Example: iRec of -4 after a scroll on a short list draws from slot 0.
        iTopRec = iRec
        If iTopRec < 0 Then iTopRec = 0
        If iTopRec > 22 Then iTopRec = 22

        'Loop for 9 items
        'so go from min to min + 8 - there are probably only a few entries per block

        For iBtnNum = 0 To 8
            ' Also covers slots past the packed count, which FillLoops has marked inactive. Tag
            ' 255 is the value LoopButtonClick reads as "no loop in this row".
            If Not Loops(iunit, iBtnNum + iTopRec).Active Or Not (objController(iunit).Active) Then
                'record is inactive
                GetButton(iBtnNum).Text = ""
                GetButton(iBtnNum).Tag = 255
                GetPVLabel(iBtnNum).Text = ""
                GetPVLabel(iBtnNum).Tag = 255
                GetSPLabel(iBtnNum).Text = ""
                GetSPLabel(iBtnNum).Tag = 255
                GetOULabel(iBtnNum).Text = ""
                GetOULabel(iBtnNum).Tag = 255
                GetCMLabel(iBtnNum).Text = ""
                GetCMLabel(iBtnNum).Tag = 255
                GetUNLabel(iBtnNum).Text = ""
                GetUNLabel(iBtnNum).Tag = 255
                GetCasLabel(iBtnNum).Text = ""
                GetCasLabel(iBtnNum).Tag = 255
            Else
                ' Option Strict Off lets this Integer act as a condition, so any nonzero value
                ' takes this branch and the control mode is not looked at.
                If Loops(iunit, iBtnNum + iTopRec).ShutDn Then
                    strCntl = "ShutDn"
                Else
                    ' Maps the numeric control mode to the mode column text. Modes 1 and 11 both
                    ' read "Auto", and modes 8, 17 and 18 take their text from the resource key
                    ' "SPRG".
                    Select Case Loops(iunit, iBtnNum + iTopRec).ControlMode
                        Case 0

                            strCntl = "Off   "

                        Case 1

                            strCntl = "Auto  "

                        Case 2

                            strCntl = "Manual"

                        Case 3

                            strCntl = "Foam"

                        Case 4

                            strCntl = "Lv2 Wet" 'Level controlled by wet loop

                        Case 5

                            strCntl = "Lv3 Dry" 'Level controlled by wet loop

                        Case 6

                            strCntl = "O2 Enrh"

                        Case 7

                            strCntl = "4 Gas "

                        Case 8
                            strCntl = RM.Rs("SPRG")

                        Case 9

                            strCntl = "3 Gas "
                            ' For loop type 5 the mode text is overridden to "Off" when the output
                            ' device matches the one named for that mode. Here it is device 0, so
                            ' a type 5 loop in mode 9 with device 1 still reads "3 Gas".
                            If (Loops(iunit, iBtnNum + iTopRec).LoopType = 5) And (Loops(iunit, iBtnNum + iTopRec).OutADev = 0) Then
                                'Vent loop and out to Ambient device
                                strCntl = "Off   "
                            End If

                        Case 10

                            strCntl = "3 Gas " 'Vent loop and out to HDW shortcut device 3
                            If (Loops(iunit, iBtnNum + iTopRec).LoopType = 5) And (Loops(iunit, iBtnNum + iTopRec).OutADev = 1) Then 'Vent loop and out to HDW shortcut device 3
                                strCntl = "Off   "
                            End If

                        Case 11

                            strCntl = "Auto  "

                        Case 12

                            strCntl = "Lv2 Dry" 'level controlled by wet loop

                        Case 13

                            strCntl = "Lv3 Wet" 'level controlled by wet loop

                        Case 14

                            strCntl = "3 Gas "
                            If (Loops(iunit, iBtnNum + iTopRec).LoopType = 5) And (Loops(iunit, iBtnNum + iTopRec).OutADev = 1) Then 'Vent loop and out to HDW shortcut device 3
                                strCntl = "Off   "
                            End If

                        Case 15

                            strCntl = "Mix   "

                        Case 16

                            strCntl = "2 Gas "
                            ' The parentheses make the device test an either/or inside the type
                            ' test. Example: mode 16, type 5, device 3 gives "Off"; the same loop
                            ' with device 1 keeps "2 Gas".
                            If (Loops(iunit, iBtnNum + iTopRec).LoopType = 5) And (Loops(iunit, iBtnNum + iTopRec).OutADev = 0 Or Loops(iunit, iBtnNum + iTopRec).OutADev = 3) Then  'Vent loop and out to Ambient device or HDW shortcut device 0
                                strCntl = "Off   "
                            End If

                        Case 17
                            strCntl = RM.Rs("SPRG") 'CF
                            If (Loops(iunit, iBtnNum + iTopRec).LoopType = 5) And (Loops(iunit, iBtnNum + iTopRec).OutADev = 0) Then 'Vent loop and out to Ambient device
                                strCntl = "Off   "
                            End If

                        Case 18
                            strCntl = RM.Rs("SPRG") 'CF
                            If (Loops(iunit, iBtnNum + iTopRec).LoopType = 5) And (Loops(iunit, iBtnNum + iTopRec).OutADev = 1) Then 'Vent loop and out to HDW shortcut device 3
                                strCntl = "Off   "
                            End If

                        ' Any mode outside 0 to 18, such as 19 or -1, is shown as "Off".
                        Case Else

                            strCntl = "Off   "

                    End Select
                End If

                ' A loop without a cascade input is shown as "Source" if any loop of the unit
                ' names it as its CascadeFrom, and as "None" otherwise. The scan does not stop at
                ' the first match, but the result is the same.
                If Loops(iunit, iBtnNum + iTopRec).CascadeFrom = -1 Then

                    strOutCasted = "None"
                    For i = 0 To 31
                        If goLoops(iunit, i).CascadeFrom = Loops(iunit, iBtnNum + iTopRec).LpNumber Then
                            strOutCasted = "Source"
                        End If
                    Next i
                Else
                    ' For a cascaded loop, the column shows the name of the loop whose index is in
                    ' CascadeFrom. It is read directly from goLoops rather than from the packed
                    ' array.
                    strOutCasted = goLoops(UnitNumber, Loops(iunit, iBtnNum + iTopRec).CascadeFrom).LpName
                End If
                GetButton(iBtnNum).Text = Loops(iunit, iBtnNum + iTopRec).LpName
                ' Loop number as a string. LoopButtonClick converts it back with CInt, so the row
                ' and the gauge opened from it always agree.
                GetButton(iBtnNum).Tag = CStr(Loops(iunit, iBtnNum + iTopRec).LpNumber)

                ' Value text comes from FormatDecimal, which is given the loop number, so each
                ' loop can be formatted its own way.
                GetPVLabel(iBtnNum).Text = FormatDecimal(UnitNumber, Loops(iunit, iBtnNum + iTopRec).LpNumber, CStr(Loops(iunit, iBtnNum + iTopRec).CurrVal))
                GetPVLabel(iBtnNum).Tag = CStr(Loops(iunit, iBtnNum + iTopRec).LpNumber)

                GetSPLabel(iBtnNum).Text = FormatDecimal(UnitNumber, Loops(iunit, iBtnNum + iTopRec).LpNumber, CStr(Loops(iunit, iBtnNum + iTopRec).Setpoint))
                GetSPLabel(iBtnNum).Tag = CStr(Loops(iunit, iBtnNum + iTopRec).LpNumber)

                ' Output is always shown with one decimal, for example 5 becomes "5.0" and 100
                ' becomes "100.0".
                GetOULabel(iBtnNum).Text = Format(Loops(iunit, iBtnNum + iTopRec).Outpercent, "##0.0")
                GetOULabel(iBtnNum).Tag = CStr(Loops(iunit, iBtnNum + iTopRec).LpNumber)

                GetCMLabel(iBtnNum).Text = strCntl
                GetCMLabel(iBtnNum).Tag = CStr(Loops(iunit, iBtnNum + iTopRec).LpNumber)

                GetUNLabel(iBtnNum).Text = Loops(iunit, iBtnNum + iTopRec).Units
                GetUNLabel(iBtnNum).Tag = CStr(Loops(iunit, iBtnNum + iTopRec).LpNumber)
                GetCasLabel(iBtnNum).Text = strOutCasted
                GetCasLabel(iBtnNum).Tag = CStr(Loops(iunit, iBtnNum + iTopRec).LpNumber)
            End If
        Next iBtnNum

    End Sub

    ''' <summary>
    ''' Rebuilds the packed display list for a unit from goLoops entries 0 to 15. It resets those 16
    ''' slots to inactive with type -1, then copies each loop that passes the filters into the next
    ''' free slot j. Example: if only loops 0, 2 and 7 pass, they land in slots 0, 1 and 2 and
    ''' iNumDispLps becomes 3.
    ''' </summary>
    Sub FillLoops(ByVal iunit As Object)
        Dim i As Integer
        Dim j As Integer

        j = 0
        For i = 0 To 15
            Loops(iunit, i).Active = False
            Loops(iunit, i).LoopType = -1
        Next i
        For i = 0 To 15
            ' Each filter branch below is empty on purpose: a loop that matches one is skipped and
            ' j does not advance. Loops that are Nothing, of boil or Ro2 type, or of type -1 are
            ' skipped. So are vent loops on output device 1 in "Fermentation" mode, input loops
            ' whose output device is not 4, and inactive loops.
            If goLoops(iunit, i) Is Nothing Then
            ElseIf ((goLoops(iunit, i).LoopType = clsB310Loop.LpType.LpBoil) Or (goLoops(iunit, i).LoopType = clsB310Loop.LpType.LpRo2) Or (goLoops(iunit, i).LoopType = -1)) Then
                'Jacket loop dont show and 2nd Ovr Ign loop turned off.
            ElseIf (UnitIni(iunit).ControlMode = "Fermentation") And (goLoops(iunit, i).LoopType = clsB310Loop.LpType.LpVent) And goLoops(iunit, i).OutputADevice = 1 Then
                'AO
            ElseIf (goLoops(iunit, i).LoopType = clsB310Loop.LpType.LpInput And goLoops(iunit, i).OutputADevice <> 4) Then
                'Out device differs from AI
            ElseIf goLoops(iunit, i).Active Then
                '4 more entries
                Loops(iunit, j).LoopType = goLoops(iunit, i).LoopType
                ' Only loops that reach this branch are active, so every packed slot below j has
                ' Active set to True.
                Loops(iunit, j).Active = goLoops(iunit, i).Active
                Loops(iunit, j).LpNumber = goLoops(iunit, i).LpNumber
                Loops(iunit, j).LpName = goLoops(iunit, i).LpName
                ' The name "OvlAir" is shown as "OvlMix". Only the display copy is renamed, and
                ' goLoops keeps its name.
                If Loops(iunit, j).LpName = "OvlAir" Then
                    'special
                    Loops(iunit, j).LpName = "OvlMix"
                End If

                Loops(iunit, j).ControlMode = goLoops(iunit, i).ControlMode
                Loops(iunit, j).InputDevice = goLoops(iunit, i).InputDevice
                Loops(iunit, j).InputModule = goLoops(iunit, i).InputModule
                Loops(iunit, j).InputType = goLoops(iunit, i).InputType
                Loops(iunit, j).Units = goLoops(iunit, i).Units
                Loops(iunit, j).CurrVal = goLoops(iunit, i).CurrValue
                Loops(iunit, j).Setpoint = goLoops(iunit, i).SetPoint
                Loops(iunit, j).Outpercent = goLoops(iunit, i).OutPercent
                Loops(iunit, j).CascadeFrom = goLoops(iunit, i).CascadeFrom
                Loops(iunit, j).OutADev = goLoops(iunit, i).OutputADevice
                ' Copied as an Integer; FillTable's shutdown test treats any nonzero value as set.
                Loops(iunit, j).ShutDn = goLoops(iunit, i).SupvShutDown
                j = j + 1
            End If
        Next i

        ' j is the number of loops kept, from 0 to 16. The scroll handlers use it to bound iRec.
        iNumDispLps = j
    End Sub

    ''' <summary>
    ''' Builds the designer controls, clears the timer guard and positions the form. Row content
    ''' waits for Load and Activated.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        TimerFlag = False
        PositionScreen(Me)
    End Sub

#End Region

    ''' <summary>
    ''' Load only styles and blanks the table through InitDisplay. Any error is shown in a message
    ''' box and written to the event log, so the form still opens.
    ''' </summary>
    Private Sub Formcolor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Call InitDisplay()
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.UIFlow, clsQUAVOVEXEventLogger.LogTargets.File, "formColor Load")
            End If

            Exit Sub

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ERROR:FormColor-Load")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Resets all nine rows to blank with Tag 255 and applies the row fonts and colours. It then
    ''' sets the column headers, taking their text from resource keys except the fixed "Mode"
    ''' header. It shows no loop data; FillTable fills the rows later.
    ''' </summary>
    Public Sub InitDisplay()
        Dim i As Integer
        Dim j As Integer
        Dim oBtn As Button
        Dim oLbl As Label

        'Centers the form on screen and brings to front.
        j = 0

        PositionScreen(Me)
        Me.BackColor = clrFormBack
        Panel1.BackColor = clrFormBack
        For i = 0 To 8
            oBtn = GetButton(i)
            oBtn.Text = ""
            ' 255 marks the row as empty until FillTable gives it a loop number.
            oBtn.Tag = 255
            oBtn.TextAlign = ContentAlignment.MiddleCenter
            oBtn.BackColor = clrCmdBack
            oBtn.ForeColor = clrCmdFore
            oBtn.Font = s20Font

            oLbl = GetPVLabel(i)
            oLbl.Text = ""
            oLbl.TextAlign = ContentAlignment.MiddleCenter
            oLbl.Font = s20Font
            oLbl.BackColor = clrTextDefaultBack
            oLbl.ForeColor = clrTextDefaultFore
            oLbl.Tag = 255

            oLbl = GetSPLabel(i)
            oLbl.Text = ""
            oLbl.TextAlign = ContentAlignment.MiddleCenter
            oLbl.Font = s20Font
            oLbl.BackColor = clrTextDefaultBack
            oLbl.ForeColor = clrTextDefaultFore
            oLbl.Tag = 255

            oLbl = GetOULabel(i)
            oLbl.Text = ""
            oLbl.TextAlign = ContentAlignment.MiddleCenter
            oLbl.Font = s20Font
            oLbl.BackColor = clrTextDefaultBack
            oLbl.ForeColor = clrTextDefaultFore
            oLbl.Tag = 255

            oLbl = GetCMLabel(i)
            oLbl.Text = ""
            oLbl.TextAlign = ContentAlignment.MiddleCenter
            oLbl.Font = s20Font
            oLbl.BackColor = clrTextDefaultBack
            oLbl.ForeColor = clrTextDefaultFore
            oLbl.Tag = 255

            oLbl = GetUNLabel(i)
            oLbl.Text = ""
            oLbl.TextAlign = ContentAlignment.MiddleCenter
            oLbl.Font = s20Font
            oLbl.BackColor = clrTextDefaultBack
            oLbl.ForeColor = clrTextDefaultFore
            oLbl.Tag = 255

            oLbl = GetCasLabel(i)
            oLbl.Text = ""
            oLbl.TextAlign = ContentAlignment.MiddleCenter
            oLbl.Font = s20Font
            oLbl.BackColor = clrTextDefaultBack
            oLbl.ForeColor = clrTextDefaultFore
            oLbl.Tag = 255

        Next
        lblLpName.Text = RM.Rs("LPNM")
        lblLpName.TextAlign = ContentAlignment.MiddleCenter
        lblLpName.Font = s16Font
        lblLpName.BackColor = System.Drawing.Color.LightBlue
        lblLpName.ForeColor = System.Drawing.Color.Black

        lblPV.Text = RM.Rs("PV")
        lblPV.TextAlign = ContentAlignment.MiddleCenter
        lblPV.Font = s16Font
        lblPV.BackColor = System.Drawing.Color.LightBlue
        lblPV.ForeColor = System.Drawing.Color.Black

        lblSP.Text = RM.Rs("SP")
        lblSP.TextAlign = ContentAlignment.MiddleCenter
        lblSP.Font = s16Font
        lblSP.BackColor = System.Drawing.Color.LightBlue
        lblSP.ForeColor = System.Drawing.Color.Black

        lblOU.Text = RM.Rs("OUT")
        lblOU.TextAlign = ContentAlignment.MiddleCenter
        lblOU.Font = s16Font
        lblOU.BackColor = System.Drawing.Color.LightBlue
        lblOU.ForeColor = System.Drawing.Color.Black

        lblCM.Text = "Mode"
        lblCM.TextAlign = ContentAlignment.MiddleCenter
        lblCM.Font = s16Font
        lblCM.BackColor = System.Drawing.Color.LightBlue
        lblCM.ForeColor = System.Drawing.Color.Black

        lblUN.Text = RM.Rs("UNITS")
        lblUN.TextAlign = ContentAlignment.MiddleCenter
        lblUN.Font = s16Font
        lblUN.BackColor = System.Drawing.Color.LightBlue
        lblUN.ForeColor = System.Drawing.Color.Black


        lblCas.Text = RM.Rs("CASC")
        lblCas.TextAlign = ContentAlignment.MiddleCenter
        lblCas.Font = s16Font
        lblCas.BackColor = System.Drawing.Color.LightBlue
        lblCas.ForeColor = System.Drawing.Color.Black

    End Sub

    ''' <summary>
    ''' Shared click path for row Index. Users above privilege level 20 are refused at once. Clicks
    ''' are also ignored when the controller is inactive or OIT-locked. Otherwise the loop number is
    ''' read from the row's button Tag and that loop's gauge is opened through MainForm. Any
    ''' exception is caught and ignored.
    ''' </summary>
    Private Sub LoopButtonClick(ByVal Index As Integer)
        Dim lResp As Integer
        Dim iLoopNum As Integer = 255
        Dim oBtn As Button

        If CurrentPrivilegeLevel > 20 Then Exit Sub

        Try
            ' Uses the global UnitNumber, so the lock state checked is that of the unit currently
            ' selected in the main form.
            If Not objController(UnitNumber).Active Or objController(UnitNumber).OITLocked Then Exit Sub

            oBtn = GetButton(Index)
            If Not (oBtn Is Nothing) Then
                ' iLoopNum stays 255 when GetButton returns Nothing. That happens for index 9,
                ' which the tenth-row handlers pass, so those clicks act like clicks on an empty
                ' row.
                iLoopNum = CInt(oBtn.Tag)
            End If
            ' An empty row is ignored for users above level 10. At level 10 or below it still
            ' clears CurrentScreen, with no gauge opened.
            If iLoopNum = 255 And CurrentPrivilegeLevel > 10 Then Exit Sub
            ' Set before the gauge call, so CurrentScreen is -1 on both the empty-row path and the
            ' gauge path.
            CurrentScreen = -1
            If iLoopNum = 255 Then
                'Just a return
            Else
                MainForm.CallGauge(iLoopNum)
            End If
            Exit Sub

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Tells whether a goLoops slot of the current unit counts as a next record. Numbers outside 0
    ''' to 31 give False. An inactive loop gives True. An active loop gives False only if it is a
    ''' boil loop. Any exception leaves False after the error is shown and logged.
    ''' </summary>
    Private Function IsNextRecord(ByVal iLoopNum As Integer) As Boolean
        Dim iResp As Integer
        Dim i As Integer

        IsNextRecord = False


        Try
            i = 0

            If iLoopNum > 31 Then
                Exit Function
            End If
            If iLoopNum < 0 Then
                Exit Function
            End If

            ' An inactive loop returns True here because the range check above has already ruled
            ' out numbers over 31.
            If Not (goLoops(UnitNumber, iLoopNum).Active) Then
                If iLoopNum > 31 Then
                    IsNextRecord = False
                Else
                    IsNextRecord = True
                End If
            Else
                If goLoops(UnitNumber, iLoopNum).LoopType = clsB310Loop.LpType.LpBoil Then
                    IsNextRecord = False
                Else
                    IsNextRecord = True
                End If
            End If
            Exit Function


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ERROR - FillTable2")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If

        Finally

        End Try
    End Function
#Region "   Depreciated"
    ''' <summary>
    ''' Scrolls the table down one row and resets LogOffTimer. The new top row is stored in
    ''' MainForm.TopLoopNum so ChangeUnitUpdate restores it later. No Handles clause connects this
    ''' handler to a control here.
    ''' </summary>
    Private Sub cmdDown_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        'Shifts the table contents down 1 row

        Try
            LogOffTimer = 0
            iRec += 1
            ' Stops when the last packed loop reaches the bottom row. Example: with 12 loops the
            ' top row can go no further than 3. With fewer than 9 loops the limit is negative;
            ' FillTable then draws from slot 0, and the next up-scroll resets iRec to 0.
            If iRec > iNumDispLps - 9 Then iRec = iNumDispLps - 9
            If iRec > 22 Then iRec = 22
            MainForm.TopLoopNum(UnitNumber) = iRec

            FillTable(UnitNumber)



        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ERROR - CmdScrollDown")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If

        Finally

        End Try

    End Sub


    ''' <summary>
    ''' Scrolls the table up one row and resets LogOffTimer, then stores and redraws as the down
    ''' handler does. Any iRec at 0 or below, including a negative one, becomes 0.
    ''' </summary>
    Private Sub cmdUp_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        'Shifts the table contents up 1 row
        Try

            LogOffTimer = 0
            If iRec > 0 Then iRec -= 1 Else iRec = 0
            MainForm.TopLoopNum(UnitNumber) = iRec
            FillTable(UnitNumber)


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ERROR - CmdScrollUp")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If

        Finally

        End Try

    End Sub
#End Region



    ''' <summary>
    ''' The timer is turned off so no refresh runs against a form that is closing. The close itself
    ''' is not cancelled.
    ''' </summary>
    Private Sub Formcolor_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        'Hide the form and disable the timer on the form
        Try

            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.UIFlow, clsQUAVOVEXEventLogger.LogTargets.File, "formColor Closing")
            End If
            Timer1.Enabled = False

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ERROR - FormColor-Closing")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If

        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Periodic refresh. It repacks Loops from goLoops and then redraws the rows, in that order,
    ''' because FillTable reads only the packed copy.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            ' The catch block shows a modal message box, and that box keeps processing messages,
            ' so another tick can arrive before this one ends. The flag makes that tick return at
            ' once.
            If TimerFlag Then Exit Sub
            TimerFlag = True

            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.UIFlow, clsQUAVOVEXEventLogger.LogTargets.File, "formColor Timer Tick")
            End If

            ' Uses the global UnitNumber, so the table follows whichever unit the main form has
            ' selected at each tick.
            FillLoops(UnitNumber)

            FillTable(UnitNumber)
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.UIFlow, clsQUAVOVEXEventLogger.LogTargets.File, "formColor Timer Tick Exit")
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ERROR:Color-Timer")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If

        End Try
        ' Cleared after the Try block so an error in a tick does not leave refreshes blocked for
        ' good. An early exit above skips this line, but the running tick that set the flag clears
        ' it.
        TimerFlag = False
    End Sub

    ''' <summary>
    ''' Each activation redraws the table for the current unit and restarts the timer, but only when
    ''' bHasHdw is set. Without it the table keeps what InitDisplay left, and no refresh runs.
    ''' </summary>
    Private Sub Formcolor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        'Start the scroll timer to move the loops around.

        Try

            ' ChangeUnitUpdate runs before the timer starts, so the first tick finds the table
            ' already filled and iRec already restored from TopLoopNum.
            If bHasHdw Then
                ChangeUnitUpdate(UnitNumber)
                Timer1.Enabled = True
                Timer1.Start()
            End If

            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.UIFlow, clsQUAVOVEXEventLogger.LogTargets.File, "formColor Activate")
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ERROR:FrmColor-Activate")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If

        Finally


        End Try

    End Sub

    Private Sub Panel2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel2.Paint

    End Sub

    ''' <summary>
    ''' Clicking Panel2 shows a fixed message box.
    ''' </summary>
    Private Sub pnl_click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Panel2.Click
        MsgBox("panel = ")

    End Sub

    ''' <summary>
    ''' Opens the gauge for the loop number stored in the clicked label's Tag. This skips the
    ''' privilege and lock checks in LoopButtonClick. No Handles clause connects it here; the row
    ''' labels use LoopButtonClick instead.
    ''' </summary>
    Private Sub Label_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        'Clicked a label
        Dim lblAddr As String   'Label address
        Dim iPos As Integer     'For parsing address
        Dim iRow As Integer     'Row
        Dim iLoop As Integer = 255

        ' Tag holds either a loop number string set by FillTable or the integer 255, and CType
        ' turns both into an Integer.
        iLoop = CType(CType(sender, Label).Tag, Integer)

        lblAddr = Mid(sender.Name, 1, 10)

        MainForm.CallGauge(iLoop)
    End Sub

    ''' <summary>
    ''' Stops refreshing whenever the form loses focus. Activated restarts the timer when the form
    ''' comes back.
    ''' </summary>
    Private Sub Formcolor_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate

        Timer1.Enabled = False
        If Not EvLogger Is Nothing Then
            EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.UIFlow, clsQUAVOVEXEventLogger.LogTargets.File, "formColor DeActivate")
        End If

    End Sub

    ''' <summary>
    ''' Maps row 0 to 8 onto the row buttons. Any other index returns Nothing, which LoopButtonClick
    ''' checks for. FillTable and InitDisplay only pass 0 to 8.
    ''' </summary>
    Private Function GetButton(ByVal Index As Integer) As Button
        Select Case Index
            Case 0
                Return btn1
            Case 1
                Return btn2
            Case 2
                Return btn3
            Case 3
                Return btn4
            Case 4
                Return btn5
            Case 5
                Return btn6
            Case 6
                Return btn7
            Case 7
                Return btn8
            Case 8
                Return btn9

        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' Same row mapping for the present value labels, returning Nothing outside 0 to 8.
    ''' </summary>
    Private Function GetPVLabel(ByVal Index As Integer) As Label
        Select Case Index
            Case 0
                Return lblPV1
            Case 1
                Return lblPV2
            Case 2
                Return lblPV3
            Case 3
                Return lblPV4
            Case 4
                Return lblPV5
            Case 5
                Return lblPV6
            Case 6
                Return lblPV7
            Case 7
                Return lblPV8
            Case 8
                Return lblPV9

        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' Same row mapping for the setpoint labels.
    ''' </summary>
    Private Function GetSPLabel(ByVal Index As Integer) As Label
        Select Case Index
            Case 0
                Return lblSP1
            Case 1
                Return lblSP2
            Case 2
                Return lblSP3
            Case 3
                Return lblSP4
            Case 4
                Return lblSP5
            Case 5
                Return lblSP6
            Case 6
                Return lblSP7
            Case 7
                Return lblSP8
            Case 8
                Return lblSP9

        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' Same row mapping for the output labels.
    ''' </summary>
    Private Function GetOULabel(ByVal Index As Integer) As Label
        Select Case Index
            Case 0
                Return lblOU1
            Case 1
                Return lblOU2
            Case 2
                Return lblOU3
            Case 3
                Return lblOU4
            Case 4
                Return lblOU5
            Case 5
                Return lblOU6
            Case 6
                Return lblOU7
            Case 7
                Return lblOU8
            Case 8
                Return lblOU9

        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' Same row mapping for the mode labels.
    ''' </summary>
    Private Function GetCMLabel(ByVal Index As Integer) As Label
        Select Case Index
            Case 0
                Return lblCM1
            Case 1
                Return lblCM2
            Case 2
                Return lblCM3
            Case 3
                Return lblCM4
            Case 4
                Return lblCM5
            Case 5
                Return lblCM6
            Case 6
                Return lblCM7
            Case 7
                Return lblCM8
            Case 8
                Return lblCM9

        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' Same row mapping for the units labels.
    ''' </summary>
    Private Function GetUNLabel(ByVal Index As Integer) As Label
        Select Case Index
            Case 0
                Return lblUN1
            Case 1
                Return lblUN2
            Case 2
                Return lblUN3
            Case 3
                Return lblUN4
            Case 4
                Return lblUN5
            Case 5
                Return lblUN6
            Case 6
                Return lblUN7
            Case 7
                Return lblUN8
            Case 8
                Return lblUN9

        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' Same row mapping for the cascade labels.
    ''' </summary>
    Private Function GetCasLabel(ByVal Index As Integer) As Label
        Select Case Index
            Case 0
                Return lblCas1
            Case 1
                Return lblCas2
            Case 2
                Return lblCas3
            Case 3
                Return lblCas4
            Case 4
                Return lblCas5
            Case 5
                Return lblCas6
            Case 6
                Return lblCas7
            Case 7
                Return lblCas8
            Case 8
                Return lblCas9

        End Select
        Return Nothing
    End Function

#Region "   Event Handlers"
    ''' <summary>
    ''' Each row handler passes its zero-based row to LoopButtonClick, so button N opens the loop in
    ''' row N-1.
    ''' </summary>
    Private Sub btn1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn1.Click
        LoopButtonClick(0)
    End Sub

    ''' <summary>
    ''' Passes row 9, for which GetButton returns Nothing, so the click is treated as an empty row.
    ''' It has no Handles clause.
    ''' </summary>
    Private Sub btn10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LoopButtonClick(9)
    End Sub

    Private Sub btn2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn2.Click
        LoopButtonClick(1)
    End Sub

    Private Sub btn3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn3.Click
        LoopButtonClick(2)
    End Sub

    Private Sub btn4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn4.Click
        LoopButtonClick(3)
    End Sub

    Private Sub btn5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn5.Click
        LoopButtonClick(4)
    End Sub

    Private Sub btn6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn6.Click
        LoopButtonClick(5)
    End Sub

    Private Sub btn7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn7.Click
        LoopButtonClick(6)
    End Sub

    Private Sub btn8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn8.Click
        LoopButtonClick(7)
    End Sub

    Private Sub btn9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn9.Click
        LoopButtonClick(8)
    End Sub

    ''' <summary>
    ''' Label clicks also pass only the row index. The loop opened comes from the row's button Tag,
    ''' not from this label's own Tag.
    ''' </summary>
    Private Sub lblCM1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCM1.Click
        LoopButtonClick(0)
    End Sub

    Private Sub lblCM10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LoopButtonClick(9)
    End Sub

    Private Sub lblCM2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCM2.Click
        LoopButtonClick(1)
    End Sub

    Private Sub lblCM3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCM3.Click
        LoopButtonClick(2)
    End Sub

    Private Sub lblCM4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCM4.Click
        LoopButtonClick(3)
    End Sub

    Private Sub lblCM5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCM5.Click
        LoopButtonClick(4)
    End Sub

    Private Sub lblCM6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCM6.Click
        LoopButtonClick(5)
    End Sub

    Private Sub lblCM7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCM7.Click
        LoopButtonClick(6)
    End Sub

    Private Sub lblCM8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCM8.Click
        LoopButtonClick(7)
    End Sub

    Private Sub lblCM9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCM9.Click
        LoopButtonClick(8)
    End Sub

    Private Sub lblOU1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblOU1.Click
        LoopButtonClick(0)
    End Sub

    Private Sub lblOU10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LoopButtonClick(9)
    End Sub

    Private Sub lblOU2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblOU2.Click
        LoopButtonClick(1)
    End Sub

    Private Sub lblOU3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblOU3.Click
        LoopButtonClick(2)
    End Sub

    Private Sub lblOU4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblOU4.Click
        LoopButtonClick(3)
    End Sub

    Private Sub lblOU5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblOU5.Click
        LoopButtonClick(4)
    End Sub

    Private Sub lblOU6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblOU6.Click
        LoopButtonClick(5)
    End Sub

    Private Sub lblOU7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblOU7.Click
        LoopButtonClick(6)
    End Sub

    Private Sub lblOU8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblOU8.Click
        LoopButtonClick(7)
    End Sub

    Private Sub lblOU9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblOU9.Click
        LoopButtonClick(8)
    End Sub

    Private Sub lblPV1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblPV1.Click
        LoopButtonClick(0)
    End Sub

    Private Sub lblPV10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LoopButtonClick(9)
    End Sub

    Private Sub lblPV2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblPV2.Click
        LoopButtonClick(1)
    End Sub

    Private Sub lblPV3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblPV3.Click
        LoopButtonClick(2)
    End Sub

    Private Sub lblPV4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblPV4.Click
        LoopButtonClick(3)
    End Sub

    Private Sub lblPV5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblPV5.Click
        LoopButtonClick(4)
    End Sub

    Private Sub lblPV6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblPV6.Click
        LoopButtonClick(5)
    End Sub

    Private Sub lblPV7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblPV7.Click
        LoopButtonClick(6)
    End Sub

    Private Sub lblPV8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblPV8.Click
        LoopButtonClick(7)
    End Sub

    Private Sub lblPV9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblPV9.Click
        LoopButtonClick(8)
    End Sub

    Private Sub lblSP1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblSP1.Click
        LoopButtonClick(0)
    End Sub

    Private Sub lblSP10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LoopButtonClick(9)
    End Sub

    Private Sub lblSP2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblSP2.Click
        LoopButtonClick(1)
    End Sub

    Private Sub lblSP3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblSP3.Click
        LoopButtonClick(2)
    End Sub

    Private Sub lblSP4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblSP4.Click
        LoopButtonClick(3)
    End Sub

    Private Sub lblSP5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblSP5.Click
        LoopButtonClick(4)
    End Sub

    Private Sub lblSP6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblSP6.Click
        LoopButtonClick(5)
    End Sub

    Private Sub lblSP7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblSP7.Click
        LoopButtonClick(6)
    End Sub

    Private Sub lblSP8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblSP8.Click
        LoopButtonClick(7)
    End Sub

    Private Sub lblSP9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblSP9.Click
        LoopButtonClick(8)
    End Sub

    Private Sub lblUN1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblUN1.Click
        LoopButtonClick(0)
    End Sub

    Private Sub lblUN10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LoopButtonClick(9)
    End Sub

    Private Sub lblUN2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblUN2.Click
        LoopButtonClick(1)
    End Sub

    Private Sub lblUN3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblUN3.Click
        LoopButtonClick(2)
    End Sub

    Private Sub lblUN4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblUN4.Click
        LoopButtonClick(3)
    End Sub

    Private Sub lblUN5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblUN5.Click
        LoopButtonClick(4)
    End Sub

    Private Sub lblUN6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblUN6.Click
        LoopButtonClick(5)
    End Sub

    Private Sub lblUN7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblUN7.Click
        LoopButtonClick(6)
    End Sub

    Private Sub lblUN8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblUN8.Click
        LoopButtonClick(7)
    End Sub

    Private Sub lblUN9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblUN9.Click
        LoopButtonClick(8)
    End Sub

    Private Sub lblCas1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCas1.Click
        LoopButtonClick(0)
    End Sub

    Private Sub lblCas10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LoopButtonClick(9)
    End Sub

    Private Sub lblCas2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCas2.Click
        LoopButtonClick(1)
    End Sub

    Private Sub lblCas3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCas3.Click
        LoopButtonClick(2)
    End Sub

    Private Sub lblCas4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCas4.Click
        LoopButtonClick(3)
    End Sub

    Private Sub lblCas5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCas5.Click
        LoopButtonClick(4)
    End Sub

    Private Sub lblCas6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCas6.Click
        LoopButtonClick(5)
    End Sub

    Private Sub lblCas7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCas7.Click
        LoopButtonClick(6)
    End Sub

    Private Sub lblCas8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCas8.Click
        LoopButtonClick(7)
    End Sub

    Private Sub lblCas9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCas9.Click
        LoopButtonClick(8)
    End Sub
#End Region

    ''' <summary>
    ''' Shows a unit: restores its saved top row and rebuilds and redraws the table. It then greys
    ''' the row buttons while the unit is OIT-locked and restores the normal colour otherwise. This
    ''' matches LoopButtonClick, which ignores clicks on a locked unit.
    ''' </summary>
    Public Sub ChangeUnitUpdate(ByVal NewUnit As Integer)
        ' Places existing information on screen - used to fill correctly
        'resets buttons to foreground if no longer oitlocked

        Dim oBtn As Button
        Dim bOITLock As Boolean

        ' Each unit keeps its own top row in MainForm.TopLoopNum, which the scroll handlers
        ' update, so switching units returns to where that unit was left.
        iRec = MainForm.TopLoopNum(NewUnit)
        ' Must run before FillTable, which reads the packed slots that this call rebuilds for the
        ' new unit.
        FillLoops(NewUnit)
        FillTable(NewUnit)
        ' The lock state is read once after the redraw and applied to all nine buttons, including
        ' blank ones.
        bOITLock = objController(NewUnit).OITLocked
        For i As Integer = 0 To 8
            oBtn = GetButton(i)
            If Not bOITLock Then
                oBtn.ForeColor = clrCmdFore
            Else
                oBtn.ForeColor = Color.LightGray
            End If
        Next


    End Sub

    ''' <summary>
    ''' Scrolls down eight rows, capped at the same limits as the one-row scroll. Example: with 20
    ''' loops and iRec 10, the top row becomes 11 (20 - 9) rather than 18.
    ''' </summary>
    Private Sub cmdPageDn_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Shifts the table contents down 8 rows

        Try
            LogOffTimer = 0

            iRec += 8
            ' A list of fewer than 9 loops makes this limit negative. FillTable still draws from
            ' slot 0.
            If iRec > iNumDispLps - 9 Then iRec = iNumDispLps - 9
            If iRec > 22 Then iRec = 22

            MainForm.TopLoopNum(UnitNumber) = iRec

            FillTable(UnitNumber)


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ERROR - CmdPageDown")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If

        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Scrolls up eight rows. A top row above 7 drops by 8, and any other value becomes 0, so iRec
    ''' 10 gives 2 and iRec 5 gives 0. The result is stored in MainForm.TopLoopNum and the table is
    ''' redrawn.
    ''' </summary>
    Private Sub cmdPageUp_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try

            LogOffTimer = 0
            'MC340 calls this routine different

            If iRec > 7 Then iRec -= 8 Else iRec = 0
            MainForm.TopLoopNum(UnitNumber) = iRec
            FillTable(UnitNumber)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ERROR - CmdPageUp")
            If Not EvLogger Is Nothing Then
                EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
            End If

        Finally

        End Try
    End Sub

    Private Sub btn1_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn1.EnabledChanged

    End Sub

    ''' <summary>
    ''' Hiding the form stops the timer so no refresh runs while it is out of view. Showing it again
    ''' does not restart the timer here; Activated does that.
    ''' </summary>
    Private Sub Formcolor_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        If Not Visible Then
            Timer1.Stop()
            Timer1.Enabled = False
        End If
    End Sub
End Class
