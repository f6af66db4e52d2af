Option Strict Off
Option Explicit On
Imports B310CTRL
Imports DordaFen
Imports DORVONIA.QUAVOVEXStatic
Imports DORVONIA.[Static]


Partial Public Class frmPump
	Inherits System.Windows.Forms.Form
	
	Private Sub frmPump_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Debug, clsQUAVOVEXEventLogger.LogTargets.CONSOLE, "frmPump Load")

		FillPumpData()
		' Runs after FillPumpData so the table is complete before the controls are filled.
		FillControls(iDisplay)
		m_Active = True
    End Sub
	
	Private Sub FillPumpData()
		
		Dim iLoopIndex As Integer
		Dim iHW As Integer
		Dim iCascadeLpNum As Integer
		Dim iPumpAsgn As Integer
		Dim dPumpCalRate As Double
		Dim dSetPoint As Double
		Dim sLpName As String
		Dim iLpType As Integer
		Dim iControlMode As Integer
		Dim iPWMPeriod As Integer
		Dim iPWM As Integer
		Dim i As Integer
		Dim ctr As Integer
		
		ctr = 0
		i = 0
		
		Try
			' Loop number 255 marks an empty slot, so slots after the last packed loop read as
			' unused.
			For iLoopIndex = 0 To 31
				PumpData(iLoopIndex).LoopNum = CInt("255")
				PumpData(iLoopIndex).PumpAsgn = CInt("0")
				PumpData(iLoopIndex).ControlMode = CInt("0")
				PumpData(iLoopIndex).CalFlowRate = CDbl("0")
				PumpData(iLoopIndex).TotalFlowRate = CDbl("0")
				PumpData(iLoopIndex).LoopName = ""
				PumpData(iLoopIndex).Setpoint = CDbl("0")
				PumpData(iLoopIndex).PWM = 0
				PumpData(iLoopIndex).LpType = 0
			Next iLoopIndex
			' ctr counts kept loops and always points at the next free slot, so kept loops stay
			' contiguous.
			For iLoopIndex = 0 To 31
				'get loop data to fill caption
				iCascadeLpNum = goLoops(m_UnitNumber, iLoopIndex).LpNumber
				sLpName = goLoops(m_UnitNumber, iLoopIndex).LpName
				iPumpAsgn = goLoops(m_UnitNumber, iLoopIndex).PumpAssign
				dPumpCalRate = goLoops(m_UnitNumber, iLoopIndex).PumpCalFlowRate
				dSetPoint = goLoops(m_UnitNumber, iLoopIndex).SetPoint
				iLpType = goLoops(m_UnitNumber, iLoopIndex).LoopType
				iControlMode = goLoops(m_UnitNumber, iLoopIndex).ControlMode
				iPWMPeriod = goLoops(m_UnitNumber, iLoopIndex).PWMPeriod
				
				If iPWMPeriod < 1 Then
					iPWM = 0
				Else
					' Double division rounded to Integer with banker's rounding: 2500 gives 2,
					' 3500 gives 4.
					iPWM = iPWMPeriod / 1000
				End If
				' Only loops with a real number (not 255) and type 2 or 10 are kept.
				If iCascadeLpNum <> 255 AndAlso (iLpType = 2 Or iLpType = 10) Then
					If iPumpAsgn = 1 Or iPumpAsgn = 2 Then
						' The cascade lookup indexes goLoops by the loop's own number, not by
						' iLoopIndex.
						iHW = goLoops(m_UnitNumber, iCascadeLpNum).CascadeFrom
						If iHW = -1 Then
							iPumpAsgn = 0
							goLoops(m_UnitNumber, iCascadeLpNum).PumpAssign = 0
						Else
							' Assignment 1 or 2 is kept only when the source loop is type 3 and
							' cascading is enabled.
							If goLoops(m_UnitNumber, iHW).LoopType = 3 And goLoops(m_UnitNumber, iCascadeLpNum).CascadeEnable = True Then
							Else
								iPumpAsgn = 0
								goLoops(m_UnitNumber, iCascadeLpNum).PumpAssign = 0
							End If
						End If
					End If
					PumpData(ctr).LoopNum = iCascadeLpNum
					PumpData(ctr).LpType = iLpType
					PumpData(ctr).PumpAsgn = iPumpAsgn
					' Any nonzero mode is stored as 2, so mode 1 becomes 2.
					If iControlMode = 0 Then
						PumpData(ctr).ControlMode = iControlMode
					Else
						PumpData(ctr).ControlMode = 2
					End If
					PumpData(ctr).CalFlowRate = CDbl(AutoFormat(CStr(dPumpCalRate)))
					PumpData(ctr).LoopName = sLpName
					PumpData(ctr).Setpoint = dSetPoint
					PumpData(ctr).PWM = iPWM
					ctr = ctr + 1
				End If
			Next iLoopIndex
		Catch ex As Exception
			' Loops after the failing one are skipped, while slots already filled keep their data.
			MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "ERROR-FillPumpData")
            If EvLogger IsNot Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.Err, clsQUAVOVEXEventLogger.LogTargets.CONSOLE, ex.Message & ex.StackTrace)
		End Try
	End Sub
End Class
