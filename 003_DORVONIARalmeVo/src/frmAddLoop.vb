' Lets an operator add, edit or remove one control loop in the shared goLoops table, picked by a
' unit and a loop index. Unit and LoopNum must be set before the form loads. frmAddLoop_Load reads
' goLoops at that pair to choose add mode (type LT_NONE) or edit mode, then checks the radio
' button for the stored type. Each option's CheckedChanged handler runs one Setup routine, which
' fills the input and output lists from the controller's hardware modules or from serial driver
' files and shows the matching fields. cmdAdd_Click checks the choices and writes the loop through
' a long fixed sequence of Change calls while stepping a progress window; cmdRemove_Click deletes
' the loop. Serial ports are scanned at load, and again by Timer1 until one appears.
Imports B310CTRL

Partial Public Class frmAddLoop
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Unit and loop index of the goLoops entry being edited. Both come from the Unit and LoopNum
	''' properties and must be set before Load, which reads goLoops with them.
	''' </summary>
	Private m_Unit As Integer
	Private m_Loop As Integer
	''' <summary>
	''' True when the slot already held a loop at load time. In that case the Setup routines do not
	''' write defaults over the loaded values, and saving does not reset pump calibration or totals.
	''' </summary>
	Private m_EditFlag As Boolean = False
	''' <summary>
	''' True when the loaded loop was a variable speed pump. cmdAdd_Click and cmdRemove_Click
	''' compare it with the new type to decide whether to switch the main screen.
	''' </summary>
	Private m_WasPump As Boolean = False
	''' <summary>
	''' Progress window shared by the constructor, Load, Shown, cmdAdd_Click and cmdRemove_Click.
	''' Each save or remove creates a new window and overwrites this reference.
	''' </summary>
	Private frmProg As frmProgress

	''' <summary>
	''' Serial driver file names in the same order as the driver rows in lstInp, so
	''' lstInp.SelectedIndex picks the matching file here.
	''' </summary>
	Private ListItems() As String
	''' <summary>
	''' For serial loops, maps each row of lstOut to that parameter's index in the config file's
	''' full list, which can contain blank entries that are not shown; filled by FillParamsList.
	''' </summary>
	Private ParamNums() As Integer
	''' <summary>
	''' Set while btnCfgEP_Click runs, so a second click during its dialogs is ignored.
	''' </summary>
	Private bEPConfigFlag As Boolean

#Region "Windows Form Designer generated code "
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

		bEPConfigFlag = False

		' The progress window is shown during construction and load, then hidden in
		' frmAddLoop_Shown. Its value steps through 5, 10, 20 and 30.
		frmProg = New frmProgress
		frmProg.Text = RM.Rs("USRLP")
		frmProg.lblStatus.Text = RM.Rs("USRLD")
		frmProg.pbProgress.Minimum = 0
		frmProg.pbProgress.Maximum = 32
		frmProg.pbProgress.Value = 0
		frmProg.Show()
		frmProg.Refresh()
		frmProg.pbProgress.Value = 5

    End Sub

#End Region 

	''' <summary>
	''' Set by the caller before the form is shown; Load and every Setup routine index goLoops and
	''' objController with it.
	''' </summary>
	Public Property Unit() As Integer
		Get
			Unit = m_Unit
		End Get
		Set(ByVal Value As Integer)
			m_Unit = Value
		End Set
	End Property

	Public Property LoopNum() As Integer
		Get
			LoopNum = m_Loop
		End Get
		Set(ByVal Value As Integer)
			m_Loop = Value
		End Set
	End Property

	Private Sub frmAddLoop_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Dim Typ As clsB310Loop.LpType

		Try
			' Controls are placed at fixed pixel positions with the shared s16Font and captions
			' from RM.Rs, so the designer layout is replaced on every load.
			PositionDialog(Me)

			lblAddLp.Top = 10
			lblAddLp.Left = 80
			lblAddLp.Height = 30
			lblAddLp.Width = 200
			lblAddLp.Font = s16Font

			lblName.Top = 40
			lblName.Left = 10
			lblName.Height = 30
			lblName.Width = 70
			lblName.Font = s16Font
			lblName.Text = RM.Rs("NM")

			lblUnits.Top = 40
			lblUnits.Left = 280
			lblUnits.Height = 30
			lblUnits.Width = 60
			lblUnits.Font = s16Font
			lblUnits.Text = RM.Rs("UNITS") & ":"

			txtLpName.Top = 40
			txtLpName.Left = 80
			txtLpName.Height = 30
			txtLpName.Width = 140
			txtLpName.Font = s16Font
			txtLpName.Text = ""

			txtUnits.Top = 40
			txtUnits.Left = 340
			txtUnits.Height = 30
			txtUnits.Width = 100
			txtUnits.Font = s16Font
			txtUnits.Text = RM.Rs("NONE")

			Panel1.Top = 100
			Panel1.Left = 40
			Panel1.Height = 276
			Panel1.Width = 230

			lblType.Top = 10
			lblType.Left = 20
			lblType.Height = 25
			lblType.Width = 180
			lblType.Font = s16Font
			lblType.Text = RM.Rs("LT")

			optAnalog.Top = 30
			optAnalog.Left = 20
			optAnalog.Height = 25
			optAnalog.Width = 200
			optAnalog.Font = s16Font
			optAnalog.Text = RM.Rs("AN")

			optAuxOut.Top = 60
			optAuxOut.Left = 20
			optAuxOut.Height = 25
			optAuxOut.Width = 200
			optAuxOut.Font = s16Font
			optAuxOut.Text = RM.Rs("CH")

			optVSPump.Top = 90
			optVSPump.Left = 20
			optVSPump.Height = 25
			optVSPump.Width = 200
			optVSPump.Font = s16Font
			optVSPump.Text = RM.Rs("P05")

			optVS420.Top = 120
			optVS420.Left = 20
			optVS420.Height = 25
			optVS420.Width = 200
			optVS420.Font = s16Font
			optVS420.Text = RM.Rs("P420")

			optRS232In.Top = 150
			optRS232In.Left = 20
			optRS232In.Height = 25
			optRS232In.Width = 200
			optRS232In.Font = s16Font
			optRS232In.Text = RM.Rs("RSINP")

			optRS232Out.Top = 180
			optRS232Out.Left = 20
			optRS232Out.Height = 25
			optRS232Out.Width = 200
			optRS232Out.Font = s16Font
			optRS232Out.Text = RM.Rs("RSOUT")

			optRS232LP.Top = 210
			optRS232LP.Left = 20
			optRS232LP.Height = 25
			optRS232LP.Width = 200
			optRS232LP.Font = s16Font
			optRS232LP.Text = RM.Rs("RSLP")

			lblInpDev.Top = 80
			lblInpDev.Left = 300
			lblInpDev.Height = 20
			lblInpDev.Width = 200
			lblInpDev.Font = s16Font
			lblInpDev.Text = RM.Rs("INPDV")

			lblOutDev.Top = 80
			lblOutDev.Left = 540
			lblOutDev.Height = 20
			lblOutDev.Width = 200
			lblOutDev.Font = s16Font
			lblOutDev.Text = RM.Rs("OUTDV")

			' Both device lists start empty and are filled only when a loop type option becomes
			' checked and its Setup routine runs.
			lstInp.Items.Clear()
			lstInp.Top = 100
			lstInp.Left = 300
			lstInp.Height = 160
			lstInp.Width = 200
			lstInp.Font = s16Font

			lstOut.Items.Clear()
			lstOut.Top = 100
			lstOut.Left = 540
			lstOut.Height = 160
			lstOut.Width = 200
			lstOut.Font = s16Font

			cmdAdd.Top = 410
			cmdAdd.Left = 304
			cmdAdd.Height = 50
			cmdAdd.Width = 140
			cmdAdd.Font = s16Font
			cmdAdd.Text = RM.Rs("OK")
			cmdAdd.BackColor = clrInnerButtonBack
			cmdAdd.ForeColor = clrInnerButtonFore

			cmdCancel.Top = 410
			cmdCancel.Left = 540
			cmdCancel.Height = 50
			cmdCancel.Width = 140
			cmdCancel.Font = s16Font
			cmdCancel.Text = RM.Rs("CAN")
			cmdCancel.BackColor = clrInnerButtonBack
			cmdCancel.ForeColor = clrInnerButtonFore

			' btnCfgEP is made visible by ScanSerialPorts when the device manager reports no
			' serial port.
			btnCfgEP.Top = 410
			btnCfgEP.Left = 72
			btnCfgEP.Height = 50
			btnCfgEP.Width = 140
			btnCfgEP.Font = s16Font
			btnCfgEP.BackColor = clrInnerButtonBack
			btnCfgEP.ForeColor = clrInnerButtonFore

			cmdRemove.Top = 10
			cmdRemove.Left = 600
			cmdRemove.Height = 50
			cmdRemove.Width = 140
			cmdRemove.Font = s16Font
			cmdRemove.Text = RM.Rs("RMV")
			cmdRemove.BackColor = clrInnerButtonBack
			cmdRemove.ForeColor = clrInnerButtonFore

			Label1.Text = RM.Rs("PG")
			Label2.Text = RM.Rs("IG")
			Label3.Text = RM.Rs("NORM")
			Label4.Text = RM.Rs("SPL")
			Label5.Text = RM.Rs("SPH")

			frmProg.pbProgress.Value = 10
			frmProg.Refresh()

			Me.Refresh()

			' Ports are scanned before the option for the stored type is checked below. Checking a
			' serial option runs SetupRS232Loop, which selects an entry from cmbPort.
			ScanSerialPorts()

			' With no port found, Timer1 keeps calling ScanSerialPorts, and that routine stops the
			' timer once any port appears.
			If optRS232In.Enabled = False Then Timer1.Enabled = True

			frmProg.pbProgress.Value = 20
			frmProg.Refresh()

			' LT_NONE in the slot means an empty loop, so the form runs in add mode. Any other
			' type means edit mode, and the stored values are copied into the fields.
			Typ = goLoops(m_Unit, m_Loop).LoopType

			If Not Typ = LT_NONE Then
				m_EditFlag = True
				lblAddLp.Text = RM.Rs("EDLP")

				txtLpName.Text = goLoops(m_Unit, m_Loop).LpName
				txtUnits.Text = goLoops(m_Unit, m_Loop).Units
				' Gains are shown with two decimals, for example 2.5 shows as 2.50, and the
				' normalising constant with up to four integer digits.
				txtPGain.Text = Format(goLoops(m_Unit, m_Loop).PGain, "##0.00")
				txtIGain.Text = Format(goLoops(m_Unit, m_Loop).IGain, "##0.00")
				txtNorm.Text = Format(goLoops(m_Unit, m_Loop).NormConst, "###0.00")
				txtSPH.Text = CStr(goLoops(m_Unit, m_Loop).SPHighLimit)
				txtSPL.Text = CStr(goLoops(m_Unit, m_Loop).SPLowLimit)
				' The chart range boxes start from the stored set-point limits, because the chart
				' branch of cmdAdd_Click writes those boxes back as the set-point limits.
				txtLRng.Text = (txtSPL.Text)
				txtHRng.Text = (txtSPH.Text)
			Else
				lblAddLp.Text = RM.Rs("ADDLP")
				txtLpName.Text = ""
				txtUnits.Text = RM.Rs("NONE")
			End If


			' Checking an option raises its CheckedChanged event, which runs the matching Setup
			' routine to fill the lists and select the devices this loop already owns. In add mode
			' nothing is checked, so the lists stay empty until the user picks a type.
			If Typ = clsB310Loop.LpType.LT_ANALOG Then
				optAnalog.Checked = True
			ElseIf Typ = clsB310Loop.LpType.ChtLp Then
				optAuxOut.Checked = True
			ElseIf Typ = clsB310Loop.LpType.VarSpdLo Then
				' OutputTypeA of a pump loop separates the two pump options: VS05 checks
				' optVSPump, and any other output type checks optVS420.
				m_WasPump = True
				If goLoops(m_Unit, m_Loop).OutputTypeA = clsB310Loop.OutType.VS05 Then
					optVSPump.Checked = True
				Else
					optVS420.Checked = True
				End If
			ElseIf Typ = clsB310Loop.LpType.LT_SERIAL Then
				' A serial loop with both a string input and a string output gets the two-way
				' option. A string input alone gets the input option, and any other serial loop
				' gets the output option.
				If goLoops(m_Unit, m_Loop).InputType = clsB310Loop.InType.RS232String And goLoops(m_Unit, m_Loop).OutputTypeA = clsB310Loop.OutType.RS232Str Then
					optRS232LP.Checked = True
				ElseIf goLoops(m_Unit, m_Loop).InputType = clsB310Loop.InType.RS232String Then
					optRS232In.Checked = True
				Else
					optRS232Out.Checked = True
				End If
			End If
		Catch ex As Exception
			' Errors during load are written only to the file log. The form still opens in
			' whatever state it had reached.
			If EvLogger IsNot Nothing Then
				EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.File, "Error in frmAddLoop_Load")
			End If
		End Try
	End Sub

	''' <summary>
	''' Enables the three serial options only when the serial device manager reports a port among
	''' indexes 24 to 31, and lists each such port in cmbPort as Port 1 to Port 8.
	''' </summary>
	Private Sub ScanSerialPorts()
		Dim objDevMgr As clsRS232PortMgr
		Dim I As Integer

		Try
			' Everything is disabled and cleared first, so a rescan from Timer1 rebuilds the list
			' instead of adding duplicates.
			optRS232In.Enabled = False
			optRS232Out.Enabled = False
			optRS232LP.Enabled = False
			cmbPort.Items.Clear()
			Call CheckRS232Driver()

			objDevMgr = objControlBus.SerialDevMgr

			If objDevMgr IsNot Nothing Then
				For I = 24 To 31
					If objDevMgr.PortExists(I) Then
						cmbPort.Items.Add("Port " & CStr(I - 23))
						optRS232In.Enabled = True
						optRS232Out.Enabled = True
						optRS232LP.Enabled = True
						' Finding any port stops the rescans that Load started.
						Timer1.Enabled = False
					End If
				Next
				' btnCfgEP is shown only when no port was found, so the port driver can be
				' configured from this form.
				If optRS232In.Enabled = False Then
					btnCfgEP.Visible = True
				End If
			End If
		Catch ex As Exception

		End Try
	End Sub

	Private Sub CheckRS232Driver()
		Dim cfgmgr As DordaFen.clsConfigMgr

		cfgmgr = New DordaFen.clsConfigMgr
	End Sub

	Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
		Me.Close()
	End Sub

	''' <summary>
	''' Once the form is on screen, the load-time progress window is set to 30 and hidden.
	''' </summary>
	Private Sub frmAddLoop_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
		frmProg.pbProgress.Value = 30
		frmProg.Refresh()
		Call frmProg.Hide()
	End Sub

	''' <summary>
	''' Opens the on-screen keyboard for the loop name, seeded with the current text. Errors are
	''' shown in a message box and also logged to file.
	''' </summary>
	Private Sub txtLpName_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLpName.Click
		Dim dlgKbd As frmkbd

		Try
			dlgKbd = New frmkbd
			dlgKbd.Visible = False
			dlgKbd.SetMasterCtl(txtLpName)
			dlgKbd.SetExistingValue(RM.Rs("LPNM"), txtLpName.Text)
			dlgKbd.ShowDialog()
			dlgKbd.Dispose()
		Catch ex As Exception
			MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:AddLp-Keybd")
			If EvLogger IsNot Nothing Then
				EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
			End If
		Finally
		End Try
	End Sub

	''' <summary>
	''' Checks the dialog and writes the loop in one of four ways, chosen by the checked option.
	''' Each way creates a new progress window and steps it once per setting written.
	''' </summary>
	Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
		Dim I As Integer
		Dim J As Integer
		Dim MBText As String
		Dim InA As String
		Dim OutA As String

		' Shown after saving either pump type.
		MBText = "You have configured a Variable Speed Pump loop.  It will appear on the Pumps screen but not on the Summary screen."

		' An empty name is refused before anything is written.
		If txtLpName.Text = "" Then
			MsgBox(RM.Rs("NONAME"))
			Exit Sub
		End If

		' Names must be unique among the active loops in this unit. The slot being edited is
		' skipped, so an edited loop can keep its own name.
		For I = 0 To 31
			If goLoops(m_Unit, I).Active And goLoops(m_Unit, I).LpName = txtLpName.Text And m_Loop <> I Then
				MsgBox(RM.Rs("DUPLP"))
				Exit Sub
			End If
		Next

		' Analog loop. Each selected row is cut down to its device number: text from character 10
		' on for the input and from character 11 on for the output. A side whose remainder is not
		' numeric is unused, but at least one side must be numeric. An input of exactly "None"
		' also fixes the units at %.
		If optAnalog.Checked Then
			InA = lstInp.SelectedItem
			If Not InA = "None" Then
				InA = Mid(InA, 10)
			Else
				txtUnits.Text = "%"
			End If
			OutA = lstOut.SelectedItem
			If Not OutA = "None" Then
				OutA = Mid(OutA, 11)
			End If
			If Not IsNumeric(OutA) And Not IsNumeric(InA) Then
				MsgBox(RM.Rs("NOIO"))
				Exit Sub
			End If

			' The progress maximum is 32, and each completed setting adds one.
			frmProg = New frmProgress
			frmProg.Text = RM.Rs("USRLP")
			frmProg.lblStatus.Text = RM.Rs("USRCF")
			frmProg.pbProgress.Minimum = 0
			frmProg.pbProgress.Maximum = 32
			frmProg.pbProgress.Value = 0
			frmProg.Show()
			frmProg.Refresh()

			ChangeLoopName(m_Unit, m_Loop, txtLpName.Text, False)
			frmProg.pbProgress.Value += 1
			frmProg.Refresh()

            ' If the loop was serial, its serial input and output assignments are cleared before
            ' ChangeLoopType makes it analog.
            If goLoops(m_Unit, m_Loop).LoopType = clsB310Loop.LpType.LT_SERIAL Then
                ChangeLoopInputAssignment(m_Unit, m_Loop, 255, 0, 0, False)
                ChangeLoopOutputAssignment(m_Unit, m_Loop, 0, 255, 0, 0, False)
            End If
            ChangeLoopType(m_Unit, m_Loop, clsB310Loop.LpType.LT_ANALOG, False)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()
            If IsNumeric(OutA) Then
                ' Turns the number in the output label back into a device index. The setup
                ' routines never list index 3, and they label indexes 4 and up with their own
                ' number, so results from 3 up move up one. Label 2 gives 1, and label 4 gives 4.
                J = CInt(OutA) - 1
                If J >= 3 Then J += 1
                ' Channel 0 drives the chosen analog output device J. Channel 1 is emptied by
                ' setting its type, module, device and assignment to nothing.
                ChangeLoopOutputType(m_Unit, m_Loop, 0, clsB310Loop.OutType.VS05, False)
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
                ChangeLoopOutputType(m_Unit, m_Loop, 1, clsB310Loop.OutType.OutputTypeNotSet, False)
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
                ChangeLoopOutputModule(m_Unit, m_Loop, 0, clsB310Hardware.HDWModules.AnOutMod)
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
                ChangeLoopOutputModule(m_Unit, m_Loop, 1, clsB310Hardware.HDWModules.NoHdwMod)
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
                ChangeLoopOutputDevice(m_Unit, m_Loop, 0, J)
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
                ChangeLoopOutputDevice(m_Unit, m_Loop, 1, clsB310Hardware.HDWModules.NoHdwMod)
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
                ChangeLoopOutputAssignment(m_Unit, m_Loop, 0, clsB310Hardware.HDWModules.AnOutMod, J, clsB310Hardware.AnOutDevices.VSPump, False)
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
                ChangeLoopOutputAssignment(m_Unit, m_Loop, 1, clsB310Hardware.HDWModules.NoHdwMod, 0, 0, False)
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
                ChangeLoopOutputAction(m_Unit, m_Loop, clsB310Loop.OutAct.NoAction)
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
            Else
                ' With no output chosen, both channels have their type and assignment cleared.
                ChangeLoopOutputType(m_Unit, m_Loop, 0, clsB310Loop.OutType.OutputTypeNotSet, False)
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
                ChangeLoopOutputType(m_Unit, m_Loop, 1, clsB310Loop.OutType.OutputTypeNotSet, False)
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
                ChangeLoopOutputAssignment(m_Unit, m_Loop, 0, clsB310Hardware.HDWModules.NoHdwMod, 0, 0, False)
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
                ChangeLoopOutputAssignment(m_Unit, m_Loop, 1, clsB310Hardware.HDWModules.NoHdwMod, 0, 0, False)
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
            End If
            ' The input label becomes a device index the same way as the output label (label 5
            ' gives 5), then that device on the analog input module is assigned as a user analog
            ' input.
            If IsNumeric(InA) Then
                J = CInt(InA) - 1
                If J >= 3 Then J += 1
                ChangeLoopInputType(m_Unit, m_Loop, clsB310Loop.InType.IsUserAnalog, False)
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
                ChangeLoopInputAssignment(m_Unit, m_Loop, clsB310Hardware.HDWModules.AnInMod, J, clsB310Hardware.AnInDevices.AnalogUser, False)
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
            Else
                ' This extra step keeps the progress count the same as the numeric branch, which
                ' also advances twice.
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
                ChangeLoopInputAssignment(m_Unit, m_Loop, clsB310Hardware.HDWModules.NoHdwMod, 0, 0, False)
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
            End If
            ' Every branch puts the loop in automatic mode and clears the cascade source with -1.
            ChangeControlMode(m_Unit, m_Loop, CM_AUTO)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()
            ChangeCascFrom(m_Unit, m_Loop, -1)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()
            ChangeLoopUnits(m_Unit, m_Loop, txtUnits.Text)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()
            ChangeLoopActive(m_Unit, m_Loop, 1, True)

            frmProg.pbProgress.Value += 1
            frmProg.Refresh()
            ' Set-point limits fall back to 100 and 0 when their boxes are not numeric, for
            ' example when a box is empty.
            If Not IsNumeric(txtSPH.Text) Then
                ChangeSetHighLimit(m_Unit, m_Loop, 100)
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
            Else
                ChangeSetHighLimit(m_Unit, m_Loop, CSng(txtSPH.Text))
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
            End If

            If Not IsNumeric(txtSPL.Text) Then
                ChangeSetLowLimit(m_Unit, m_Loop, 0)
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
            Else
                ChangeSetLowLimit(m_Unit, m_Loop, CSng(txtSPL.Text))
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
            End If

            ' The normalising constant falls back to 100. Only a numeric value also sets
            ' CalSpanGain, to that value divided by 64000: 100 gives 0.0015625. With the fallback,
            ' CalSpanGain keeps the value the loop already held.
            If Not IsNumeric(txtNorm.Text) Then
                ChangeNormConst(m_Unit, m_Loop, 100)
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
            Else
                ChangeNormConst(m_Unit, m_Loop, CSng(txtNorm.Text))
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()

                goLoops(m_Unit, m_Loop).CalSpanGain = CSng(txtNorm.Text) / 64000.0#
            End If
            ' CalSpanGain, InputOffset and ZeroStandard are saved from goLoops. Only the last of
            ' the three calls passes True.
            SaveDBValue(m_Unit, m_Loop, "CalSpanGain", goLoops(m_Unit, m_Loop).CalSpanGain, False)
            SaveDBValue(m_Unit, m_Loop, "InputOffset", goLoops(m_Unit, m_Loop).InputOffset, False)
            SaveDBValue(m_Unit, m_Loop, "ZeroStandard", goLoops(m_Unit, m_Loop).ZeroStandard, True)

            ' Gains fall back to 0 when their boxes are not numeric.
            If Not IsNumeric(txtPGain.Text) Then
                ChangePGain(m_Unit, m_Loop, 0)
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
            Else
                ChangePGain(m_Unit, m_Loop, CSng(txtPGain.Text))
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
            End If

            If Not IsNumeric(txtIGain.Text) Then
                ChangeIGain(m_Unit, m_Loop, 0)
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
            Else
                ChangeIGain(m_Unit, m_Loop, CSng(txtIGain.Text))
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
            End If

            ' In every branch the display range is 0 to 100 and the set point starts at 0.
            ChangeDspLowLimit(m_Unit, m_Loop, 0)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()
            ChangeDspHighLimit(m_Unit, m_Loop, 100.0#)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()
            ChangeSetPoint(m_Unit, m_Loop, 0)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()
            ChangeLpEnableCalibration(m_Unit, m_Loop, 1)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()

            ' Pump calibration and the pump total are reset only when adding, so editing a loop
            ' keeps them.
            If m_EditFlag = False Then
                ChangePumpCalibration(m_Unit, m_Loop, 0)
                ChangePumpTotalTo0(m_Unit, m_Loop, 0)
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
            End If

        ElseIf optAuxOut.Checked Then
            ' Chart loop. It needs an output, so an output that is not numeric stops the save with
            ' NOOUT before anything is written.
            OutA = lstOut.SelectedItem
            OutA = Mid(OutA, 11)
            If Not IsNumeric(OutA) Then
                MsgBox(RM.Rs("NOOUT"))
                Exit Sub
            End If

            frmProg = New frmProgress
            frmProg.Text = RM.Rs("USRLP")
            frmProg.lblStatus.Text = RM.Rs("USRCF")
            frmProg.pbProgress.Minimum = 0
            frmProg.pbProgress.Maximum = 32
            frmProg.pbProgress.Value = 0
            frmProg.Show()
            frmProg.Refresh()

            ChangeLoopName(m_Unit, m_Loop, txtLpName.Text, False)

            frmProg.pbProgress.Value += 1
            frmProg.Refresh()
            ' The output label becomes a device index as in the analog branch, so label 2 gives 1.
            J = CInt(OutA) - 1
            If J >= 3 Then J += 1
            If goLoops(m_Unit, m_Loop).LoopType = clsB310Loop.LpType.LT_SERIAL Then
                ChangeLoopInputAssignment(m_Unit, m_Loop, clsB310Hardware.HDWModules.NoHdwMod, 0, 0, False)
                ChangeLoopOutputAssignment(m_Unit, m_Loop, 0, clsB310Hardware.HDWModules.NoHdwMod, 0, 0, False)
            End If
            ChangeLoopType(m_Unit, m_Loop, clsB310Loop.LpType.ChtLp, False)

            frmProg.pbProgress.Value += 1
            frmProg.Refresh()
            ChangeLoopOutputType(m_Unit, m_Loop, 0, clsB310Loop.OutType.VS05, False)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()
            ChangeLoopOutputType(m_Unit, m_Loop, 1, clsB310Loop.OutType.OutputTypeNotSet, False)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()
            ChangeLoopOutputModule(m_Unit, m_Loop, 0, clsB310Hardware.HDWModules.AnOutMod)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()
            ChangeLoopOutputModule(m_Unit, m_Loop, 1, clsB310Hardware.HDWModules.NoHdwMod)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()
            ChangeLoopOutputDevice(m_Unit, m_Loop, 0, J)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()
            ChangeLoopOutputDevice(m_Unit, m_Loop, 1, clsB310Hardware.HDWModules.NoHdwMod)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()
            ChangeLoopOutputAssignment(m_Unit, m_Loop, 0, clsB310Hardware.HDWModules.AnOutMod, J, clsB310Hardware.AnOutDevices.VSPump, False)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()
            ChangeLoopOutputAssignment(m_Unit, m_Loop, 1, clsB310Hardware.HDWModules.NoHdwMod, 0, 0, False)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()
            ' The chart loop gets no input type or input assignment. Its link to another loop is
            ' set through CascadeFrom further down.
            ChangeLoopInputType(m_Unit, m_Loop, clsB310Loop.InType.NoInpType, False)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()
            ChangeLoopInputAssignment(m_Unit, m_Loop, clsB310Hardware.HDWModules.NoHdwMod, 0, 0, False)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()
            ChangeLoopOutputAction(m_Unit, m_Loop, clsB310Loop.OutAct.NoAction)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()
            ChangeControlMode(m_Unit, m_Loop, CM_AUTO)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()

            ' Calibration is turned off and units are fixed at %, matching the greyed units box
            ' set up by SetupAuxOutLoop.
            ChangeLpEnableCalibration(m_Unit, m_Loop, 0)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()

            ChangeLoopUnits(m_Unit, m_Loop, "%")
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()
            ' Here the set-point limits come from the chart range boxes, not the set-point boxes,
            ' with the same fallbacks of 100 and 0.
            If Not IsNumeric(txtHRng.Text) Then
                ChangeSetHighLimit(m_Unit, m_Loop, 100)
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
            Else
                ChangeSetHighLimit(m_Unit, m_Loop, CSng(txtHRng.Text))
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
            End If
            If Not IsNumeric(txtLRng.Text) Then
                ChangeSetLowLimit(m_Unit, m_Loop, 0)
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
            Else
                ChangeSetLowLimit(m_Unit, m_Loop, CSng(txtLRng.Text))
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
            End If

            ChangeDspLowLimit(m_Unit, m_Loop, 0)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()
            ChangeDspHighLimit(m_Unit, m_Loop, 100.0#)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()
            ChangeSetPoint(m_Unit, m_Loop, 0)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()
            ChangeCO2Multiplier(m_Unit, m_Loop, 100)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()
            ChangeLoopActive(m_Unit, m_Loop, 1, True)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()

            If m_EditFlag = False Then
                ChangePumpCalibration(m_Unit, m_Loop, 0)
                ChangePumpTotalTo0(m_Unit, m_Loop, 0)
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
            End If
            ' The cascade source is cleared first, then set to the loop whose name matches the
            ' selected row. lstInp lists only active loops, so its row index is not a loop number;
            ' the name is searched across all 32 slots and the first match is used.
            ChangeCascFrom(m_Unit, m_Loop, -1)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()

            If lstInp.SelectedIndex >= 0 Then
                For I = 0 To 31
                    If goLoops(m_Unit, I).LpName = lstInp.SelectedItem Then
                        ChangeCascFrom(m_Unit, m_Loop, I)
                        frmProg.pbProgress.Value += 1
                        frmProg.Refresh()
                        Exit For
                    End If
                Next
            End If
        ElseIf optVSPump.Checked Then
			' Variable speed pump. It needs an output; the set-point and display limits are fixed
			' at 0 to 100, and the text boxes are ignored.
			OutA = lstOut.SelectedItem
			OutA = Mid(OutA, 11)
			If Not IsNumeric(OutA) Then
				MsgBox(RM.Rs("NOOUT"))
				Exit Sub
			End If

			frmProg = New frmProgress
			frmProg.Text = RM.Rs("USRLP")
			frmProg.lblStatus.Text = RM.Rs("USRCF")
			frmProg.pbProgress.Minimum = 0
			frmProg.pbProgress.Maximum = 32
			frmProg.pbProgress.Value = 0
			frmProg.Show()
			frmProg.Refresh()

			ChangeLoopName(m_Unit, m_Loop, txtLpName.Text, False)
			frmProg.pbProgress.Value += 1
			frmProg.Refresh()

			J = CInt(OutA) - 1
			If J >= 3 Then J += 1

			' As in the other branches, serial assignments are cleared before the type changes.
			If goLoops(m_Unit, m_Loop).LoopType = clsB310Loop.LpType.LT_SERIAL Then

				ChangeLoopInputAssignment(m_Unit, m_Loop, clsB310Hardware.HDWModules.NoHdwMod, 0, 0, False)
				ChangeLoopOutputAssignment(m_Unit, m_Loop, 0, clsB310Hardware.HDWModules.NoHdwMod, 0, 0, False)

			End If
			ChangeLoopType(m_Unit, m_Loop, clsB310Loop.LpType.VarSpdLo, False)

			frmProg.pbProgress.Value += 1
			frmProg.Refresh()

			ChangeLoopOutputType(m_Unit, m_Loop, 0, clsB310Loop.OutType.VS05, False)
			frmProg.pbProgress.Value += 1
			frmProg.Refresh()

			ChangeLoopOutputType(m_Unit, m_Loop, 1, clsB310Loop.OutType.OutputTypeNotSet, False)
			frmProg.pbProgress.Value += 1
			frmProg.Refresh()

			ChangeLoopOutputModule(m_Unit, m_Loop, 0, clsB310Hardware.HDWModules.AnOutMod)
			frmProg.pbProgress.Value += 1
			frmProg.Refresh()

			ChangeLoopOutputModule(m_Unit, m_Loop, 1, clsB310Hardware.HDWModules.NoHdwMod)
			frmProg.pbProgress.Value += 1
			frmProg.Refresh()

			ChangeLoopOutputDevice(m_Unit, m_Loop, 0, J)
			frmProg.pbProgress.Value += 1
			frmProg.Refresh()

			ChangeLoopOutputDevice(m_Unit, m_Loop, 1, clsB310Hardware.HDWModules.NoHdwMod)
			frmProg.pbProgress.Value += 1
			frmProg.Refresh()

			ChangeLoopOutputAssignment(m_Unit, m_Loop, 0, clsB310Hardware.HDWModules.AnOutMod, J, clsB310Hardware.AnOutDevices.VSPump, False)
			frmProg.pbProgress.Value += 1
			frmProg.Refresh()

			ChangeLoopOutputAssignment(m_Unit, m_Loop, 1, clsB310Hardware.HDWModules.NoHdwMod, 0, 0, False)
			frmProg.pbProgress.Value += 1
			frmProg.Refresh()

			ChangeLoopInputType(m_Unit, m_Loop, clsB310Loop.InType.NoInpType, False)
			frmProg.pbProgress.Value += 1
			frmProg.Refresh()

			ChangeLoopInputAssignment(m_Unit, m_Loop, clsB310Hardware.HDWModules.NoHdwMod, 0, 0, False)
			frmProg.pbProgress.Value += 1
			frmProg.Refresh()

			ChangeLoopOutputAction(m_Unit, m_Loop, clsB310Loop.OutAct.NoAction)
			frmProg.pbProgress.Value += 1
			frmProg.Refresh()

			ChangeControlMode(m_Unit, m_Loop, CM_AUTO)
			frmProg.pbProgress.Value += 1
			frmProg.Refresh()

			ChangeCascFrom(m_Unit, m_Loop, -1)
			frmProg.pbProgress.Value += 1
			frmProg.Refresh()

			ChangeLpEnableCalibration(m_Unit, m_Loop, 0)
			frmProg.pbProgress.Value += 1
			frmProg.Refresh()

			ChangeLoopUnits(m_Unit, m_Loop, "%")
			frmProg.pbProgress.Value += 1
			frmProg.Refresh()

			ChangeSetLowLimit(m_Unit, m_Loop, 0)
			frmProg.pbProgress.Value += 1
			frmProg.Refresh()

			ChangeSetHighLimit(m_Unit, m_Loop, 100.0)
			frmProg.pbProgress.Value += 1
			frmProg.Refresh()

			ChangeDspLowLimit(m_Unit, m_Loop, 0)
			frmProg.pbProgress.Value += 1
			frmProg.Refresh()

			ChangeDspHighLimit(m_Unit, m_Loop, 100.0)
			frmProg.pbProgress.Value += 1
			frmProg.Refresh()

			ChangeSetPoint(m_Unit, m_Loop, 0)
			frmProg.pbProgress.Value += 1
			frmProg.Refresh()

			ChangeCO2Multiplier(m_Unit, m_Loop, 100)
			frmProg.pbProgress.Value += 1
			frmProg.Refresh()

			ChangeLoopActive(m_Unit, m_Loop, 1, True)
			frmProg.pbProgress.Value += 1
			frmProg.Refresh()

			If m_EditFlag = False Then
				ChangePumpCalibration(m_Unit, m_Loop, 0)
				ChangePumpTotalTo0(m_Unit, m_Loop, 0)
				frmProg.pbProgress.Value += 1
				frmProg.Refresh()
			End If

			' The pump notice appears after all writes and before the progress window closes.
			MsgBox(MBText, MsgBoxStyle.OkOnly, "Add Variable Speed Pump")
		ElseIf optVS420.Checked Then
			' VS420 pump. It makes the same writes as the other pump option, but uses the VS420
			' output type and the VSPump420 device.
			OutA = lstOut.SelectedItem
			OutA = Mid(OutA, 11)
			If Not IsNumeric(OutA) Then
				MsgBox(RM.Rs("NOOUT"))
				Exit Sub
			End If


			frmProg = New frmProgress
			frmProg.Text = RM.Rs("USRLP")
			frmProg.lblStatus.Text = RM.Rs("USRCF")
			frmProg.pbProgress.Minimum = 0
			frmProg.pbProgress.Maximum = 32
			frmProg.pbProgress.Value = 0
			frmProg.Show()
			frmProg.Refresh()

			ChangeLoopName(m_Unit, m_Loop, txtLpName.Text, False)
			frmProg.pbProgress.Value += 1
			frmProg.Refresh()

			' No shift past index 3 here. Setup420PumpLoop lists only devices 0 to 2, as labels 1
			' to 3, so label 3 gives device 2.
			J = CInt(OutA) - 1

            If goLoops(m_Unit, m_Loop).LoopType = clsB310Loop.LpType.LT_SERIAL Then
                ChangeLoopInputAssignment(m_Unit, m_Loop, clsB310Hardware.HDWModules.NoHdwMod, 0, 0, False)
                ChangeLoopOutputAssignment(m_Unit, m_Loop, 0, clsB310Hardware.HDWModules.NoHdwMod, 0, 0, False)
            End If
            ChangeLoopType(m_Unit, m_Loop, clsB310Loop.LpType.VarSpdLo, False)

            frmProg.pbProgress.Value += 1
            frmProg.Refresh()

            ChangeLoopOutputType(m_Unit, m_Loop, 0, clsB310Loop.OutType.VS420, False)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()

            ChangeLoopOutputType(m_Unit, m_Loop, 1, clsB310Loop.OutType.OutputTypeNotSet, False)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()

            ChangeLoopOutputModule(m_Unit, m_Loop, 0, clsB310Hardware.HDWModules.AnOutMod)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()

            ChangeLoopOutputModule(m_Unit, m_Loop, 1, clsB310Hardware.HDWModules.NoHdwMod)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()

            ChangeLoopOutputDevice(m_Unit, m_Loop, 0, J)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()

            ChangeLoopOutputDevice(m_Unit, m_Loop, 1, clsB310Hardware.HDWModules.NoHdwMod)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()

            ChangeLoopOutputAssignment(m_Unit, m_Loop, 0, clsB310Hardware.HDWModules.AnOutMod, J, clsB310Hardware.AnOutDevices.VSPump420, False)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()

            ChangeLoopOutputAssignment(m_Unit, m_Loop, 1, clsB310Hardware.HDWModules.NoHdwMod, 0, 0, False)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()

            ChangeLoopInputType(m_Unit, m_Loop, clsB310Loop.InType.NoInpType, False)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()

            ChangeLoopInputAssignment(m_Unit, m_Loop, clsB310Hardware.HDWModules.NoHdwMod, 0, 0, False)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()

            ChangeLoopOutputAction(m_Unit, m_Loop, clsB310Loop.OutAct.NoAction)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()

            ChangeControlMode(m_Unit, m_Loop, CM_AUTO)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()

            ChangeCascFrom(m_Unit, m_Loop, -1)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()

            ChangeLpEnableCalibration(m_Unit, m_Loop, 0)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()

            ChangeLoopUnits(m_Unit, m_Loop, "%")
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()

            ChangeSetLowLimit(m_Unit, m_Loop, 0)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()

            ChangeSetHighLimit(m_Unit, m_Loop, 100.0#)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()

            ChangeDspLowLimit(m_Unit, m_Loop, 0)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()

            ChangeDspHighLimit(m_Unit, m_Loop, 100.0#)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()

            ChangeSetPoint(m_Unit, m_Loop, 0)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()

            ChangeCO2Multiplier(m_Unit, m_Loop, 100)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()

            ChangeLoopActive(m_Unit, m_Loop, 1, True)

            frmProg.pbProgress.Value += 1
            frmProg.Refresh()

            If m_EditFlag = False Then
                ChangePumpCalibration(m_Unit, m_Loop, 0)
                ChangePumpTotalTo0(m_Unit, m_Loop, 0)
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
            End If

            MsgBox(MBText, MsgBoxStyle.OkOnly, "Add Variable Speed Pump")
        ElseIf optRS232In.Checked Or optRS232Out.Checked Or optRS232LP.Checked Then
            ' Serial loop. A driver in lstInp and a parameter in lstOut must both be selected.
            If (lstInp.SelectedIndex = -1) Or (lstOut.SelectedIndex = -1) Then
                MsgBox(RM.Rs("NOIO"))
                Exit Sub
            End If

            Dim FName As String
            Dim iPos As Integer
            Dim ModNum As Integer
            Dim PortNum As Integer
            Dim ComPort As String

            ' The last two characters of the port label give its number: "Port 3" yields " 3", so
            ' PortNum is 26. A missing or unreadable selection fails the conversion and leaves the
            ' save.
            ComPort = cmbPort.SelectedItem
            Try
                PortNum = CInt(Microsoft.VisualBasic.Right(ComPort, 2)) + 23
            Catch ex As Exception
                MsgBox("Invalid Port Number")
                Return
            End Try

            If objControlBus.SerialDevMgr Is Nothing Then
                MsgBox("No serial device manager.")
                Return
            End If

            ' If the port is already in use, every other serial loop in units 0 to 3 on the same
            ' port is checked. Sharing is allowed only with the same driver file and a different
            ' parameter number. That number is the other loop's input module, or its output module
            ' when the input module is -1. Any other case is refused with DUPCM.
            If objControlBus.SerialDevMgr.PortInUse(PortNum) Then
                Dim bPortInUse As Boolean
                Dim iUnit As Integer
                Dim lp As Integer
                bPortInUse = False
                For iUnit = 0 To 3
                    For lp = 0 To 31
                        If goLoops(iUnit, lp).LoopType = clsB310Loop.LpType.LT_SERIAL And (m_Unit <> iUnit Or m_Loop <> lp) Then
                            If goLoops(iUnit, lp).PWMPeriod = PortNum Then
                                bPortInUse = True
                                FName = goLoops(iUnit, lp).SerialConfigFile
                                ' Removes everything through the last backslash, so "A\B\c.cfg"
                                ' becomes "c.cfg" and can be compared with the bare names in
                                ' ListItems.
                                iPos = InStr(FName, "\")
                                While iPos > 0
                                    FName = Microsoft.VisualBasic.Right(FName, Len(FName) - iPos)
                                    iPos = InStr(FName, "\")
                                End While
                                If goLoops(iUnit, lp).InputModule <> -1 Then
                                    ModNum = goLoops(iUnit, lp).InputModule
                                Else
                                    ModNum = goLoops(iUnit, lp).OutputModuleA
                                End If
                                If ListItems(lstInp.SelectedIndex) = FName And ParamNums(lstOut.SelectedIndex) <> ModNum Then
                                Else
                                    MsgBox(RM.Rs("DUPCM"), , "Add User Loop")
                                    Exit Sub
                                End If
                            End If
                        End If
                    Next
                Next
            End If

            ' From here on the serial branch writes its settings with the same stepped progress
            ' window as the other branches.
            frmProg = New frmProgress
            frmProg.Text = RM.Rs("USRLP")
            frmProg.lblStatus.Text = RM.Rs("USRCF")
            frmProg.pbProgress.Minimum = 0
            frmProg.pbProgress.Maximum = 32
            frmProg.pbProgress.Value = 0
            frmProg.Show()
            frmProg.Refresh()

            ChangeLoopName(m_Unit, m_Loop, txtLpName.Text, False)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()
            ' For serial loops, PWMPeriod holds the port index. Load, SetupRS232Loop and the port
            ' check above read it back from there.
            ChangePWMPeriod(m_Unit, m_Loop, PortNum)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()
            ' The input and two-way options read a string input. The chosen parameter number is
            ' stored as the input module, which FillParamsList later compares with InputModule to
            ' reselect it.
            If optRS232In.Checked Or optRS232LP.Checked Then
                ChangeLoopInputType(m_Unit, m_Loop, clsB310Loop.InType.RS232String, False)
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
                ChangeLoopInputAssignment(m_Unit, m_Loop, ParamNums(lstOut.SelectedIndex), -1, 8, False)
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
            Else
                ChangeLoopInputType(m_Unit, m_Loop, clsB310Loop.InType.NoInpType, False)
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
                ChangeLoopInputAssignment(m_Unit, m_Loop, clsB310Hardware.HDWModules.NoHdwMod, -1, 0, False)
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
            End If

            ' The output and two-way options send a string on channel 0, with the parameter number
            ' as its module, which FillParamsList compares with OutputModuleA.
            If optRS232Out.Checked Or optRS232LP.Checked Then
                ChangeLoopOutputType(m_Unit, m_Loop, 0, clsB310Loop.OutType.RS232Str, False)
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
                ChangeLoopOutputModule(m_Unit, m_Loop, 0, ParamNums(lstOut.SelectedIndex))
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
                ChangeLoopOutputAssignment(m_Unit, m_Loop, 0, ParamNums(lstOut.SelectedIndex), -1, clsB310Loop.OutType.RS232Str, False)
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
            Else
                ChangeLoopOutputType(m_Unit, m_Loop, 0, clsB310Loop.OutType.OutputTypeNotSet, False)
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
                ChangeLoopOutputModule(m_Unit, m_Loop, 0, clsB310Hardware.HDWModules.NoHdwMod)
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
                ChangeLoopOutputAssignment(m_Unit, m_Loop, 0, clsB310Hardware.HDWModules.NoHdwMod, -1, 0, False)
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
            End If
            ' Every serial option gets output action Transparent, and channel 1 is cleared.
            ChangeLoopOutputAction(m_Unit, m_Loop, clsB310Loop.OutAct.Transparent)
            ChangeLoopOutputType(m_Unit, m_Loop, 1, clsB310Loop.OutType.OutputTypeNotSet, False)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()
            ChangeLoopOutputModule(m_Unit, m_Loop, 1, clsB310Hardware.HDWModules.NoHdwMod)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()
            ChangeLoopOutputAssignment(m_Unit, m_Loop, 1, clsB310Hardware.HDWModules.NoHdwMod, -1, 0, False)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()
            ChangeLoopType(m_Unit, m_Loop, ListItems(lstInp.SelectedIndex), False)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()
            ChangeControlMode(m_Unit, m_Loop, CM_AUTO)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()
            ChangeCascFrom(m_Unit, m_Loop, -1)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()
            ChangeLoopUnits(m_Unit, m_Loop, txtUnits.Text)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()
            ChangeLoopActive(m_Unit, m_Loop, 1, True)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()
            If Not IsNumeric(txtSPH.Text) Then
                ChangeSetHighLimit(m_Unit, m_Loop, 100)
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
            Else
                ChangeSetHighLimit(m_Unit, m_Loop, CSng(txtSPH.Text))
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
            End If
            If Not IsNumeric(txtSPL.Text) Then
                ChangeSetLowLimit(m_Unit, m_Loop, 0)
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
            Else
                ChangeSetLowLimit(m_Unit, m_Loop, CSng(txtSPL.Text))
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
            End If
            ' Absolute alarm limits are set only when adding. They take SPHighLimit and SPLowLimit
            ' from goLoops after the set-point calls above, not from the text boxes.
            If m_EditFlag = False Then
                ChangeAlarmABSHighLimit(m_Unit, m_Loop, goLoops(m_Unit, m_Loop).SPHighLimit)
                ChangeAlarmABSLowLimit(m_Unit, m_Loop, goLoops(m_Unit, m_Loop).SPLowLimit)
            End If
            If Not IsNumeric(txtNorm.Text) Then
                ChangeNormConst(m_Unit, m_Loop, 100)
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
            Else
                ChangeNormConst(m_Unit, m_Loop, CSng(txtNorm.Text))
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
            End If
            If Not IsNumeric(txtPGain.Text) Then
                ChangePGain(m_Unit, m_Loop, 0)
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
            Else
                ChangePGain(m_Unit, m_Loop, CSng(txtPGain.Text))
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
            End If
            If Not IsNumeric(txtIGain.Text) Then
                ChangeIGain(m_Unit, m_Loop, 0)
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
            Else
                ChangeIGain(m_Unit, m_Loop, CSng(txtIGain.Text))
                frmProg.pbProgress.Value += 1
                frmProg.Refresh()
            End If
            ChangeDspLowLimit(m_Unit, m_Loop, 0)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()
            ChangeDspHighLimit(m_Unit, m_Loop, 100.0#)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()
            ChangeSetPoint(m_Unit, m_Loop, 0)
            frmProg.pbProgress.Value += 1
            frmProg.Refresh()
        End If

        ' Closes the progress window of whichever branch ran. If no option was checked, nothing
        ' was written, and the load-time window hidden in Shown is closed here.
        If Not frmProg Is Nothing Then frmProg.Close()

		' The main screen goes back to screen 0 only when the loop moves between pump and non-pump
		' kinds, in either direction. Staying within one kind keeps the current screen.
		If optVSPump.Checked = False And optVS420.Checked = False Then
			If m_WasPump = True Then
				MainForm.ChangeScreen(0)
			End If
		ElseIf m_WasPump = False Then
			MainForm.ChangeScreen(0)
		End If

		Me.Close()
	End Sub

	Private Sub optVS420_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optVS420.Click

	End Sub

	Private Sub optAuxOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAuxOut.Click

	End Sub

	Private Sub txtLpName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLpName.TextChanged

	End Sub

    Private Sub txtNorm_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNorm.TextChanged

    End Sub


	''' <summary>
	''' Integral gain is entered with the number pad, limited to 0 to 10000 by SetLimits, then
	''' reformatted with two decimals. A value that will not convert is left as entered.
	''' </summary>
	Private Sub txtIGain_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtIGain.Click
		Dim dlgInNum As frmInNumber

		dlgInNum = New frmInNumber
		dlgInNum.Visible = False
		dlgInNum.SetMasterCtl(txtIGain)
		dlgInNum.IsPump(False)
		dlgInNum.SetExistingValue(RM.Rs("IG"), txtIGain.Text)
		dlgInNum.SetLimits(0, 10000)
		dlgInNum.Cascade(0, RM.Rs("USLP"))
		dlgInNum.ShowDialog()
		dlgInNum.Dispose()

		Try
			txtIGain.Text = Format(CSng(txtIGain.Text), "##0.00")
		Catch ex As Exception

		End Try
	End Sub

	''' <summary>
	''' Works like the gain entry, but limited to 1 to 10000 and formatted with up to four integer
	''' digits, so 250 shows as 250.00.
	''' </summary>
	Private Sub txtNorm_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNorm.Click
		Dim dlgInNum As frmInNumber

		dlgInNum = New frmInNumber
		dlgInNum.Visible = False
		dlgInNum.SetMasterCtl(txtNorm)
		dlgInNum.IsPump(False)
		dlgInNum.SetExistingValue(RM.Rs("NORM"), txtNorm.Text)
		dlgInNum.SetLimits(1, 10000)
		dlgInNum.Cascade(0, RM.Rs("USLP"))
		dlgInNum.ShowDialog()
		dlgInNum.Dispose()

		Try
			txtNorm.Text = Format(CSng(txtNorm.Text), "###0.00")
		Catch ex As Exception

		End Try
	End Sub

	''' <summary>
	''' Proportional gain entry, limited to 0 to 10000 and formatted like the integral gain.
	''' </summary>
	Private Sub txtPGain_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPGain.Click
		Dim dlgInNum As frmInNumber

		dlgInNum = New frmInNumber
		dlgInNum.Visible = False
		dlgInNum.SetMasterCtl(txtPGain)
		dlgInNum.IsPump(False)
		dlgInNum.SetExistingValue(RM.Rs("PG"), txtPGain.Text)
		dlgInNum.SetLimits(0, 10000)
		dlgInNum.Cascade(0, RM.Rs("USLP"))
		dlgInNum.ShowDialog()
		dlgInNum.Dispose()

		Try
			txtPGain.Text = Format(CSng(txtPGain.Text), "##0.00")
		Catch ex As Exception

		End Try
	End Sub

	''' <summary>
	''' High set-point limit, 0 to 10000. Unlike the gain fields, the text is not reformatted
	''' afterwards.
	''' </summary>
	Private Sub txtSPH_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSPH.Click
		Dim dlgInNum As frmInNumber

		dlgInNum = New frmInNumber
		dlgInNum.Visible = False
		dlgInNum.SetMasterCtl(txtSPH)
		dlgInNum.IsPump(False)
		dlgInNum.SetExistingValue(RM.Rs("SPH"), txtSPH.Text)
		dlgInNum.SetLimits(0, 10000)
		dlgInNum.Cascade(0, RM.Rs("USLP"))
		dlgInNum.ShowDialog()
		dlgInNum.Dispose()
	End Sub

	''' <summary>
	''' The low set-point limit accepts negative values, from -10000 to 10000, and is not
	''' reformatted.
	''' </summary>
	Private Sub txtSPL_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSPL.Click
		Dim dlgInNum As frmInNumber

		dlgInNum = New frmInNumber
		dlgInNum.Visible = False
		dlgInNum.SetMasterCtl(txtSPL)
		dlgInNum.IsPump(False)
		dlgInNum.SetExistingValue(RM.Rs("SPL"), txtSPL.Text)
		dlgInNum.SetLimits(-10000, 10000)
		dlgInNum.Cascade(0, RM.Rs("USLP"))
		dlgInNum.ShowDialog()
		dlgInNum.Dispose()
	End Sub


	Private Sub txtUnits_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUnits.Click
		Dim dlgKbd As frmkbd

		' A light grey background marks the units as fixed. SetupIPType and the pump and chart
		' setups set it, and then the click is ignored.
		If txtUnits.BackColor.Equals(System.Drawing.Color.LightGray) Then
			Exit Sub
		End If

		Try
			dlgKbd = New frmkbd
			dlgKbd.Visible = False
			dlgKbd.SetMasterCtl(txtUnits)
			dlgKbd.SetExistingValue(RM.Rs("UNITS"), txtUnits.Text)
			dlgKbd.ShowDialog()
			dlgKbd.Dispose()
		Catch ex As Exception
			MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:AddLp-Keybd")
			If EvLogger IsNot Nothing Then
				EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.File, ex.Message & ex.StackTrace)
			End If
		Finally
		End Try
	End Sub

	''' <summary>
	''' Fills both lists with analog devices from this unit's controller for the analog option. Each
	''' list starts with the None row and then lists free devices; a device already assigned to this
	''' loop is listed and selected, and devices owned by other loops are left out.
	''' </summary>
	Private Sub SetupAnalogLoop()
		Dim I As Integer
		Dim Inp() As clsB310HdwModule.InpDev
		Dim Outp() As clsB310HdwModule.OutDev
		Dim bOneSelected As Boolean
		Dim MyHdw As clsB310HdwModule
		Dim MyControl As clsB310Controller

		' CheckedChanged also fires when an option is unchecked, so this routine does nothing
		' unless its option is now checked.
		If optAnalog.Checked = False Then
			Exit Sub
		End If
		cmbPort.Visible = False
		lblInpDev.Visible = True
		lblInpDev.Text = RM.Rs("INPDV")
		lstInp.Visible = True
		lstOut.Items.Clear()
		lstInp.Items.Clear()
		lstOut.Items.Add(RM.Rs("NONE"))
		lstInp.Items.Add(RM.Rs("NONE"))
		MyControl = objController(m_Unit)
		If MyControl IsNot Nothing Then
			' Both lists are read from the AnInMod entry of HdwModules, which supplies both input
			' and output devices here.
			MyHdw = MyControl.HdwModules(clsB310Hardware.HDWModules.AnInMod)
			If MyHdw IsNot Nothing Then
				Inp = MyHdw.GetInputDevices
				bOneSelected = False
				For I = 0 To UBound(Inp)
					' Index 3 is never offered. Labels run 1, 2, 3 for indexes 0 to 2, then equal
					' the index from 4 on, and cmdAdd_Click reverses this numbering.
					If I = 3 Then
					ElseIf Inp(I).LpAssgn = -1 Then
						If I < 4 Then
							lstInp.Items.Add(RM.Rs("AIN") & " " & CStr(I + 1))
						Else
							lstInp.Items.Add(RM.Rs("AIN") & " " & CStr(I))
						End If
					Else
						' An assigned input is shown only when this loop is already analog and the
						' device's LpAssgn equals the loop's LpNumber.
						If goLoops(m_Unit, m_Loop).LoopType = clsB310Loop.LpType.LT_ANALOG Then
							If Inp(I).LpAssgn = goLoops(m_Unit, m_Loop).LpNumber Then
								If I < 4 Then
									lstInp.Items.Add(RM.Rs("AIN") & " " & CStr(I + 1))
									lstInp.SelectedItem = (RM.Rs("AIN") & " " & CStr(I + 1))
								Else
									lstInp.Items.Add(RM.Rs("AIN") & " " & CStr(I))
									lstInp.SelectedItem = (RM.Rs("AIN") & " " & CStr(I))
								End If
								bOneSelected = True
							End If
						End If
					End If
				Next
				' With no device of this loop found, the None row is selected and the units are
				' set to %.
				If lstInp.Items.Count > 0 And bOneSelected = False Then
					lstInp.SelectedIndex = 0
					txtUnits.Text = "%"
				End If
				Outp = MyHdw.GetOutputDevices
				bOneSelected = False
				For I = 0 To UBound(Outp)
					If I = 3 Then
					ElseIf Outp(I).LpAssgn = -1 Then
						If I < 4 Then
							lstOut.Items.Add(RM.Rs("AOUT") & " " & CStr(I + 1))
						Else
							lstOut.Items.Add(RM.Rs("AOUT") & " " & CStr(I))
						End If
					Else
						' Outputs owned by this loop are kept for analog, chart and pump loops, so
						' a pump or chart loop switched to analog still sees its own output.
						If goLoops(m_Unit, m_Loop).LoopType = clsB310Loop.LpType.LT_ANALOG Or goLoops(m_Unit, m_Loop).LoopType = clsB310Loop.LpType.ChtLp Or goLoops(m_Unit, m_Loop).LoopType = clsB310Loop.LpType.VarSpdLo Then
							If Outp(I).LpAssgn = goLoops(m_Unit, m_Loop).LpNumber Then
								If I < 4 Then
									lstOut.Items.Add(RM.Rs("AOUT") & " " & CStr(I + 1))
									lstOut.SelectedItem = (RM.Rs("AOUT") & " " & CStr(I + 1))
								Else
									lstOut.Items.Add(RM.Rs("AOUT") & " " & CStr(I))
									lstOut.SelectedItem = (RM.Rs("AOUT") & " " & CStr(I))
								End If
								bOneSelected = True
							End If
						End If
					End If
				Next
				If lstOut.Items.Count > 0 And bOneSelected = False Then lstOut.SelectedIndex = 0
			End If
		End If
		' Defaults are written only in add mode, and only when GroupBox1 was hidden, as after the
		' chart or pump options or on the first choice. Values entered while it was visible
		' survive switching between analog and serial.
		If GroupBox1.Visible = False Then
			If m_EditFlag = False Then
				txtSPL.Text = "0.0"
				txtSPH.Text = "100.0"
				txtPGain.Text = "10.0"
				txtIGain.Text = "1.0"
				txtNorm.Text = "100.0"
			End If
		End If
		GroupBox1.Visible = True
		GroupBox2.Visible = False

		' SetupIPType then shows or hides the gain fields for the input just selected.
		SetupIPType()
	End Sub

	''' <summary>
	''' Shows the gain and normalising fields for serial input or two-way loops, and for analog
	''' loops with a real input. Serial output loops hide them, and so do analog loops with the None
	''' row (index 0) selected; in that analog case the units are also locked at %.
	''' </summary>
	Private Sub SetupIPType()
		If optRS232LP.Checked Or optRS232In.Checked Then
			txtUnits.BackColor = System.Drawing.Color.White
			txtPGain.Visible = True
			txtIGain.Visible = True
			txtNorm.Visible = True
			Label1.Visible = True
			Label2.Visible = True
			Label3.Visible = True
		ElseIf optRS232Out.Checked Then
			txtUnits.BackColor = System.Drawing.Color.White
			txtPGain.Visible = False
			txtIGain.Visible = False
			txtNorm.Visible = False
			Label1.Visible = False
			Label2.Visible = False
			Label3.Visible = False
		ElseIf lstInp.SelectedIndex = 0 Then
			txtUnits.Text = "%"
			txtUnits.BackColor = System.Drawing.Color.LightGray
			txtPGain.Visible = False
			txtIGain.Visible = False
			txtNorm.Visible = False
			Label1.Visible = False
			Label2.Visible = False
			Label3.Visible = False
		Else
			txtUnits.BackColor = System.Drawing.Color.White
			txtPGain.Visible = True
			txtIGain.Visible = True
			txtNorm.Visible = True
			Label1.Visible = True
			Label2.Visible = True
			Label3.Visible = True
		End If
	End Sub

	''' <summary>
	''' Sets up the chart option. lstInp lists the names of this unit's active loops as cascade
	''' sources, and lstOut lists analog outputs, chosen by the same rules as SetupAnalogLoop.
	''' </summary>
	Private Sub SetupAuxOutLoop()
		Dim I As Integer
		Dim Outp() As clsB310HdwModule.OutDev
		Dim J As Integer
		Dim bOneSelected As Boolean
		Dim MyHdw As clsB310HdwModule
		Dim MyControl As clsB310Controller

		If optAuxOut.Checked = False Then
			Exit Sub
		End If

		lblInpDev.Visible = True
		cmbPort.Visible = False 'we want to check this every time
		lblInpDev.Text = RM.Rs("CHTLP")
		lstInp.Visible = True
		lstOut.Items.Clear()
		lstInp.Items.Clear()
		' J counts the rows actually added, so the selected row matches CascadeFrom even though
		' inactive slots are skipped.
		J = 0
		For I = 0 To 31
			If goLoops(m_Unit, I).Active Then
				lstInp.Items.Add(goLoops(m_Unit, I).LpName)
				If goLoops(m_Unit, m_Loop).CascadeFrom = I Then lstInp.SelectedIndex = J
				J += 1
			End If
		Next

		MyControl = objController(m_Unit)
		If MyControl IsNot Nothing Then
			MyHdw = MyControl.HdwModules(clsB310Hardware.HDWModules.AnOutMod)
			If MyHdw IsNot Nothing Then
				Outp = MyHdw.GetOutputDevices
				bOneSelected = False
				For I = 0 To UBound(Outp)
					If I = 3 Then
					ElseIf Outp(I).LpAssgn = -1 Then
						If I < 4 Then
							lstOut.Items.Add(RM.Rs("AOUT") & " " & CStr(I + 1))
						Else
							lstOut.Items.Add(RM.Rs("AOUT") & " " & CStr(I))
						End If
					Else
						If goLoops(m_Unit, m_Loop).LoopType = clsB310Loop.LpType.LT_ANALOG Or goLoops(m_Unit, m_Loop).LoopType = clsB310Loop.LpType.ChtLp Or goLoops(m_Unit, m_Loop).LoopType = clsB310Loop.LpType.VarSpdLo Then
							If Outp(I).LpAssgn = goLoops(m_Unit, m_Loop).LpNumber Then
								If I < 4 Then
									lstOut.Items.Add(RM.Rs("AOUT") & " " & CStr(I + 1))
									lstOut.SelectedItem = (RM.Rs("AOUT") & " " & CStr(I + 1))
								Else
									lstOut.Items.Add(RM.Rs("AOUT") & " " & CStr(I))
									lstOut.SelectedItem = (RM.Rs("AOUT") & " " & CStr(I))
								End If
								bOneSelected = True
							End If
						End If
					End If
				Next
				If lstOut.Items.Count > 0 And bOneSelected = False Then lstOut.SelectedIndex = 0
			End If
		End If
		' Units are fixed at % and greyed, and GroupBox2 replaces GroupBox1 for this type.
		txtUnits.Text = "%"
		txtUnits.BackColor = System.Drawing.Color.LightGray
		GroupBox1.Visible = False
		GroupBox2.Visible = True
	End Sub

	''' <summary>
	''' Sets up the VS420 pump option with outputs 0 to 2 only, labelled 1 to 3 with no index
	''' skipped. There is no input list for this type.
	''' </summary>
	Private Sub Setup420PumpLoop()
		Dim I As Integer
		Dim Outp() As clsB310HdwModule.OutDev
		Dim bOneSelected As Boolean
		Dim MyHdw As clsB310HdwModule
		Dim MyControl As clsB310Controller

		If optVS420.Checked = False Then
			Exit Sub
		End If

		lblInpDev.Visible = False
		lstInp.Visible = False
		cmbPort.Visible = False
		lstOut.Items.Clear()
		lstInp.Items.Clear()
		MyControl = objController(m_Unit)
		If MyControl IsNot Nothing Then
			MyHdw = MyControl.HdwModules(clsB310Hardware.HDWModules.AnOutMod)
			If MyHdw IsNot Nothing Then
				Outp = MyHdw.GetOutputDevices
				bOneSelected = False
				For I = 0 To 2
					If Outp(I).LpAssgn = -1 Then
						lstOut.Items.Add(RM.Rs("AOUT") & " " & CStr(I + 1))
					Else
						If goLoops(m_Unit, m_Loop).LoopType = clsB310Loop.LpType.LT_ANALOG Or goLoops(m_Unit, m_Loop).LoopType = clsB310Loop.LpType.ChtLp Or goLoops(m_Unit, m_Loop).LoopType = clsB310Loop.LpType.VarSpdLo Then
							If Outp(I).LpAssgn = goLoops(m_Unit, m_Loop).LpNumber Then
								lstOut.Items.Add(RM.Rs("AOUT") & " " & CStr(I + 1))
								lstOut.SelectedItem = (RM.Rs("AOUT") & " " & CStr(I + 1))
								bOneSelected = True
							End If
						End If
					End If
				Next
				If lstOut.Items.Count > 0 And bOneSelected = False Then lstOut.SelectedIndex = 0
			End If
		End If
		txtUnits.Text = "%"
		txtUnits.BackColor = System.Drawing.Color.LightGray

		GroupBox1.Visible = False
		GroupBox2.Visible = False
	End Sub

	''' <summary>
	''' Sets up the VS05 pump option. Outputs follow the numbering of SetupAnalogLoop, and both
	''' field groups are hidden because cmdAdd_Click uses fixed limits for pumps.
	''' </summary>
	Private Sub SetupVSPumpLoop()
		Dim I As Integer
		Dim Outp() As clsB310HdwModule.OutDev
		Dim bOneSelected As Boolean
		Dim MyHdw As clsB310HdwModule
		Dim MyControl As clsB310Controller

		If optVSPump.Checked = False Then
			Exit Sub
		End If

		lblInpDev.Visible = False
		lstInp.Visible = False
		cmbPort.Visible = False
		lstOut.Items.Clear()
		lstInp.Items.Clear()
		MyControl = objController(m_Unit)
		If MyControl IsNot Nothing Then
			MyHdw = MyControl.HdwModules(clsB310Hardware.HDWModules.AnOutMod)
			If MyHdw IsNot Nothing Then
				Outp = MyHdw.GetOutputDevices
				bOneSelected = False
				For I = 0 To UBound(Outp)
					If I = 3 Then
					ElseIf Outp(I).LpAssgn = -1 Then
						If I < 4 Then
							lstOut.Items.Add(RM.Rs("AOUT") & " " & CStr(I + 1))
						Else
							lstOut.Items.Add(RM.Rs("AOUT") & " " & CStr(I))
						End If
					Else
						If goLoops(m_Unit, m_Loop).LoopType = clsB310Loop.LpType.LT_ANALOG Or goLoops(m_Unit, m_Loop).LoopType = clsB310Loop.LpType.ChtLp Or goLoops(m_Unit, m_Loop).LoopType = clsB310Loop.LpType.VarSpdLo Then
							If Outp(I).LpAssgn = goLoops(m_Unit, m_Loop).LpNumber Then
								If I < 4 Then
									lstOut.Items.Add(RM.Rs("AOUT") & " " & CStr(I + 1))
									lstOut.SelectedItem = (RM.Rs("AOUT") & " " & CStr(I + 1))
								Else
									lstOut.Items.Add(RM.Rs("AOUT") & " " & CStr(I))
									lstOut.SelectedItem = (RM.Rs("AOUT") & " " & CStr(I))
								End If
								bOneSelected = True
							End If
						End If
					End If
				Next
				If lstOut.Items.Count > 0 And bOneSelected = False Then lstOut.SelectedIndex = 0
			End If
		End If
		txtUnits.Text = "%"
		txtUnits.BackColor = System.Drawing.Color.LightGray

		GroupBox1.Visible = False
		GroupBox2.Visible = False
	End Sub

	''' <summary>
	''' Sets up any of the three serial options. lstInp lists the drivers in the serial config
	''' folder and cmbPort picks the port; selecting a driver fills lstOut with its parameters
	''' through FillParamsList.
	''' </summary>
	Private Sub SetupRS232Loop()
		Dim sCurConfigFile As String
		Dim iPos As Integer
		Dim sPrm As String
		Dim iIndex As Integer
		Dim I As Integer
		Dim sPort As String
		Dim iCfg As Integer
		Dim cfgmgr As DordaFen.clsConfigMgr

		If optRS232In.Checked = False And optRS232Out.Checked = False And optRS232LP.Checked = False Then
			Exit Sub
		End If

		txtUnits.BackColor = System.Drawing.Color.White
		lblInpDev.Visible = True
		lblInpDev.Text = RM.Rs("SDRV")
		lblOutDev.Text = RM.Rs("SPAR")
		lblOutDev.Visible = True
		'Driver list
		lstInp.Visible = True
		lstOut.Items.Clear()
		lstInp.Items.Clear()

		cfgmgr = New DordaFen.clsConfigMgr
		cfgmgr.SerialDriverPath = "C:\DORVONIA\SERIALCFG\"
		' ListItems must keep the same order as the lstInp rows, because cmdAdd_Click and
		' lstInp_SelectedIndexChanged index it by lstInp.SelectedIndex.
		ListItems = cfgmgr.FileList

		sCurConfigFile = goLoops(m_Unit, m_Loop).SerialConfigFile
		' The stored config file is cut to its bare name, so "X\Y\d.cfg" becomes "d.cfg" and can
		' match an entry of ListItems.
		iPos = InStr(sCurConfigFile, "\")
		While iPos > 0
			sCurConfigFile = Microsoft.VisualBasic.Right(sCurConfigFile, Len(sCurConfigFile) - iPos)
			iPos = InStr(sCurConfigFile, "\")
		End While
		lstInp.SelectedIndex = -1

		If Not ListItems Is Nothing Then
			For iIndex = 0 To UBound(ListItems)
				' A file with no driver ID still gets a row, which keeps the rows aligned with
				' ListItems.
				sPrm = cfgmgr.GetDriverID(ListItems(iIndex))
				If sPrm = "" Then
					lstInp.Items.Add("No Driver ID")
				Else
					lstInp.Items.Add(sPrm)
				End If
				' Selecting the current driver raises lstInp_SelectedIndexChanged, which loads the
				' driver's parameters and reselects the stored one.
				If sCurConfigFile = ListItems(iIndex) Then
					lstInp.SelectedIndex = iIndex
				End If
			Next
		End If
		If optRS232Out.Checked Or optRS232LP.Checked Or optRS232In.Checked Then
			If GroupBox1.Visible = False Then
				' Defaults are written only in add mode, when the set-point group was hidden. The
				' integral gain default is 0.0 here but 1.0 for analog loops.
				If m_EditFlag = False Then
					GroupBox1.Visible = True
					txtSPL.Text = "0.0"
					txtSPH.Text = "100.0"
					txtPGain.Text = "10.0"
					txtIGain.Text = "0.0"
					txtNorm.Text = "100.0"
				End If
			End If
			If optRS232Out.Checked Then
				txtPGain.Visible = False
				txtIGain.Visible = False
				txtNorm.Visible = False
				Label1.Visible = False
				Label2.Visible = False
				Label3.Visible = False
			Else
				txtPGain.Visible = True
				txtIGain.Visible = True
				txtNorm.Visible = True
				Label1.Visible = True
				Label2.Visible = True
				Label3.Visible = True
			End If
			GroupBox1.Visible = True
		End If

		' PWMPeriod holds the port index for serial loops, so a value outside 24 to 31 means no
		' port is stored.
		iCfg = goLoops(m_Unit, m_Loop).PWMPeriod
		If iCfg < 24 Or iCfg > 31 Then
			' The port list is empty when ScanSerialPorts found no port, so index 0 is selected
			' only when it exists.
			If cmbPort.Items.Count > 0 Then cmbPort.SelectedIndex = 0
		Else
			' The first port is selected as a fallback in case the stored port is no longer
			' listed. A stored 27, for example, looks for Port 4.
			If cmbPort.Items.Count > 0 Then cmbPort.SelectedIndex = 0
			sPort = "Port " & CStr(iCfg - 23)
			For I = 0 To cmbPort.Items.Count - 1
				If cmbPort.Items(I) = sPort Then
					cmbPort.SelectedIndex = I
					Exit For
				End If
			Next
		End If
		cmbPort.Visible = True
		GroupBox2.Visible = False
	End Sub

	Private Sub optAnalog_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAnalog.CheckedChanged
		SetupAnalogLoop()
	End Sub

	Private Sub optAuxOut_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAuxOut.CheckedChanged
		SetupAuxOutLoop()
	End Sub

	Private Sub optVS420_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optVS420.CheckedChanged
		Setup420PumpLoop()
	End Sub


	Private Sub optVSPump_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optVSPump.CheckedChanged
		SetupVSPumpLoop()
	End Sub

    ''' <summary>
    ''' Asks for confirmation with No as the default button, then removes the loop through
    ''' RemoveLoop. The main screen is switched only when the loop was not a pump.
    ''' </summary>
    Private Sub cmdRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemove.Click
        Dim Ans As Microsoft.VisualBasic.MsgBoxResult

        Ans = MsgBox(RM.Rs("CFRMV") & " " & goLoops(m_Unit, m_Loop).LpName & "?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "Remove Loop")
        If Ans = MsgBoxResult.Yes Then
            Me.Refresh()
            frmProg = New frmProgress
            frmProg.Text = RM.Rs("USRLP")
            frmProg.lblStatus.Text = RM.Rs("USRRM")
            frmProg.pbProgress.Minimum = 0
            frmProg.pbProgress.Maximum = 32
            frmProg.pbProgress.Value = 0
            frmProg.Show()
            frmProg.Refresh()
            RemoveLoop(m_Unit, m_Loop, True)
            frmProg.pbProgress.Value = 31
            frmProg.Refresh()
            Call frmProg.Close()
            Me.Close()
            If Not m_WasPump Then MainForm.ChangeScreen(0)
        End If
    End Sub

	Private Sub txtPGain_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPGain.TextChanged

	End Sub

	Private Sub txtIGain_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtIGain.TextChanged

	End Sub


	Private Sub optRS232_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optRS232In.Click

	End Sub

	''' <summary>
	''' For serial options, a new driver choice reloads the parameter list from the file at the same
	''' index in ListItems. For the analog option, a new input choice updates which fields are
	''' shown.
	''' </summary>
	Private Sub lstInp_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstInp.SelectedIndexChanged
		If optRS232In.Checked Or optRS232Out.Checked Or optRS232LP.Checked Then
			If Not lstInp.SelectedItem Is Nothing Then
				FillParamsList(ListItems(lstInp.SelectedIndex))
			End If
		ElseIf optAnalog.Checked Then
			SetupIPType()
		End If
	End Sub

	''' <summary>
	''' Fills lstOut with the non-empty parameter names of a serial config file and records each
	''' row's original index in ParamNums. For example, parameters {"A", "", "B"} give rows A and B
	''' with ParamNums {0, 2}.
	''' </summary>
	Private Sub FillParamsList(ByVal ConfigFile As String)
		Dim I As Integer
		Dim iCfg As Integer
		Dim iIndex As Integer
		Dim cfgmgr As DordaFen.clsConfigMgr
		Dim Params() As String

		iIndex = 0
		' ParamNums is reset to a single element holding 0, so index 0 is valid even when no
		' parameter is listed.
		ReDim ParamNums(0)
		' The list requested depends on the option: 0 for input, 1 for output, 2 for two-way.
		If optRS232In.Checked Then iCfg = 0 _
		Else If optRS232Out.Checked Then iCfg = 1 _
		Else iCfg = 2
		lstOut.Items.Clear()
		lstOut.SelectedIndex = -1
		cfgmgr = New DordaFen.clsConfigMgr
		cfgmgr.SerialDriverPath = "C:\DORVONIA\SERIALCFG\"
		Params = cfgmgr.GetParamList(ConfigFile, iCfg)

		If Not Params Is Nothing Then

			For I = 0 To UBound(Params)
				If Not Params(I) = "" Then
					lstOut.Items.Add(Params(I))
					ReDim Preserve ParamNums(iIndex)
					ParamNums(iIndex) = I
					' The stored parameter is reselected from InputModule for input and two-way
					' loops, and from OutputModuleA for output loops, which is where cmdAdd_Click
					' saved it.
					If optRS232In.Checked Or optRS232LP.Checked Then
						If goLoops(m_Unit, m_Loop).InputModule = I Then
							lstOut.SelectedIndex = iIndex
						End If
					Else
						If goLoops(m_Unit, m_Loop).OutputModuleA = I Then
							lstOut.SelectedIndex = iIndex
						End If
					End If

					iIndex += 1
				End If
			Next
		End If
	End Sub

	Private Sub optRS232In_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optRS232In.CheckedChanged
		SetupRS232Loop()
	End Sub

	Private Sub optRS232LP_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optRS232LP.CheckedChanged
		SetupRS232Loop()
	End Sub

	Private Sub optRS232Out_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optRS232Out.CheckedChanged
		SetupRS232Loop()
	End Sub

	''' <summary>
	''' Clearing the selection whenever the mouse moves keeps the text from being highlighted. Each
	''' text box below does the same.
	''' </summary>
	Private Sub txtIGain_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtIGain.MouseMove
		txtIGain.SelectionLength = 0
	End Sub

	Private Sub txtLpName_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtLpName.MouseMove
		txtLpName.SelectionLength = 0
	End Sub

	Private Sub txtNorm_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtNorm.MouseMove
		txtNorm.SelectionLength = 0
	End Sub

	Private Sub txtPGain_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtPGain.MouseMove
		txtPGain.SelectionLength = 0
	End Sub

	Private Sub txtSPH_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtSPH.MouseMove
		txtSPH.SelectionLength = 0
	End Sub

	Private Sub txtSPL_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtSPL.MouseMove
		txtSPL.SelectionLength = 0
	End Sub

	Private Sub txtUnits_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtUnits.MouseMove
		txtUnits.SelectionLength = 0
	End Sub

	Private Sub txtSPL_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSPL.TextChanged

	End Sub

	''' <summary>
	''' Chart recorder low range, -10000 to 10000. cmdAdd_Click stores it as the low set-point limit
	''' of a chart loop.
	''' </summary>
	Private Sub txtLRng_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLRng.Click
		Dim dlgInNum As frmInNumber

		dlgInNum = New frmInNumber
		dlgInNum.Visible = False
		dlgInNum.SetMasterCtl(txtLRng)
		dlgInNum.IsPump(False)
		dlgInNum.SetExistingValue("Chart Recorder Low Range", txtLRng.Text)
		dlgInNum.SetLimits(-10000, 10000)
		dlgInNum.Cascade(0, RM.Rs("USLP"))
		dlgInNum.ShowDialog()
		dlgInNum.Dispose()
	End Sub

	''' <summary>
	''' Chart recorder high range, with the same limits. cmdAdd_Click stores it as the high
	''' set-point limit of a chart loop.
	''' </summary>
	Private Sub txtHRng_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtHRng.Click
		Dim dlgInNum As frmInNumber

		dlgInNum = New frmInNumber
		dlgInNum.Visible = False
		dlgInNum.SetMasterCtl(txtHRng)
		dlgInNum.IsPump(False)
		dlgInNum.SetExistingValue("Chart Recorder High Range", txtHRng.Text)
		dlgInNum.SetLimits(-10000, 10000)
		dlgInNum.Cascade(0, RM.Rs("USLP"))
		dlgInNum.ShowDialog()
		dlgInNum.Dispose()
	End Sub

	''' <summary>
	''' Runs only while no serial port has been found; Load starts the timer and ScanSerialPorts
	''' stops it.
	''' </summary>
	Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
		ScanSerialPorts()
	End Sub

	''' <summary>
	''' Configures the RS232 port driver, then, if the user confirms, commits the Enhanced Write
	''' Filter on drive C and reboots so the change is kept. The flag blocks re-entry and is cleared
	''' on every path that returns.
	''' </summary>
	Private Sub btnCfgEP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCfgEP.Click
		If bEPConfigFlag = True Then Exit Sub
		bEPConfigFlag = True
		CheckEdgePortConfig()
		Dim result As MsgBoxResult
		result = MsgBox("The system will reboot to commit the RS232 port driver installation.  Select cancel to abort and not reboot.", _
						MsgBoxStyle.OkCancel, "Configure RS232")
		If result = MsgBoxResult.Ok Then
			Dim strC As String
			Dim ewfHandle As Integer
			Dim ewfConfig As IntPtr
			Dim cbClosed As Boolean

			' The volume path is converted into a 41-byte Unicode buffer for the write filter
			' calls.
			Dim wstr(40) As Byte
			strC = "\\.\C:"
			BuildUnicodeArray(strC, wstr)

			ewfHandle = EwfMgrOpenProtected(wstr)

			' -1 means the protected volume could not be opened, so nothing is committed.
			If ewfHandle = -1 Then
				Dim dlg As New frmMsgTimeout
				dlg.Message = "EwfMgrOpenProtected failed - make sure volume exists."
				dlg.ShowDialog()
				dlg.Dispose()
				dlg = Nothing
				bEPConfigFlag = False
				Exit Sub
			End If

			' Get config to display
			ewfConfig = EwfMgrGetProtectedVolumeConfig(ewfHandle)

			' A zero pointer means no configuration came back. The handle is closed and nothing is
			' committed.
			If ewfConfig.ToInt32 = 0 Then
				Dim dlg As New frmMsgTimeout
				dlg.Message = "EwfGetProtectedVolumeConfig returned a null pointer."
				dlg.ShowDialog()
				dlg.Dispose()
				dlg = Nothing
				cbClosed = EwfMgrClose(ewfHandle)
				bEPConfigFlag = False
				Exit Sub
			End If
			' The configuration block is only checked for presence, then freed with FreeHGlobal.
			Runtime.InteropServices.Marshal.FreeHGlobal(ewfConfig)

			' The commit is followed directly by the reboot.
			EwfMgrCommit(ewfHandle)
			RebootComputer()

		End If

		bEPConfigFlag = False
	End Sub

End Class
