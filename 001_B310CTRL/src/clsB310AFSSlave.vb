' Answers requests sent to one even slave address, using data from a shared controller.
' ProcessMessage matches the first request byte against the base address or the base address plus
' one, which picks loops 0 to 9 or loops 10 to 19. It then dispatches on the second and third
' bytes to read loop tables or unit info, to set or query the lock flag, or to write setpoints.
' Replies are built as strings of fixed 7-character fields through FillField and then copied into
' bytes. Unaddressed, unrecognized or failing requests return Nothing. SlaveAddress stays 0 until
' it is set.
Option Strict Off
Option Explicit On
Friend Class clsB310AFSSlave
	Implements IDisposable
	
	''' <summary>
	''' Shared controller whose Loops, lock flag and unit data every reply reads or writes. Dispose
	''' clears it, and after that ProcessMessage logs and returns Nothing.
	''' </summary>
	Private moController As clsB310Controller
	
	''' <summary>
	''' Base address of the first bank of ten loops; the odd address just above it selects the
	''' second bank.
	''' </summary>
	Private miSlaveAddress As Integer
	
	
	Public Property SlaveAddress() As Integer
		Get
			SlaveAddress = miSlaveAddress
		End Get
		Set(ByVal Value As Integer)
			'UPGRADE_WARNING: Integer division result truncated to Integer
			If Value = (Value \ 2) * 2 Then
				miSlaveAddress = Value
			Else
				Throw New System.ApplicationException("Slave address must be even.")
			End If
		End Set
	End Property
	
	Public Sub New(ByVal Ctrlr As clsB310Controller)
		moController = Ctrlr
	End Sub
	
	Public Sub Dispose() Implements IDisposable.Dispose
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub
	
	''' <summary>
	''' Only drops the controller reference, since the class owns nothing else.
	''' </summary>
	Protected Overridable Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
		End If
		moController = Nothing
	End Sub
	
	Public Function ProcessMessage(ByVal Msg() As Byte) As Byte()
		Dim LoopCount, CtrlMode, LoopType, OutputADevice As Integer
		Dim RspMsg() As Byte
		Dim RspStr, TmpStr As String
		Dim StartIndex As Integer
		Dim n, x As Integer

		Try
			' The top bit of the address byte is masked off, so 5 and 133 both match base 4 plus
			' one and select StartIndex 10, which is loops 10 to 19.
			If (Msg(0) And 127) = miSlaveAddress Then
				StartIndex = 0
			ElseIf (Msg(0) And 127) = miSlaveAddress + 1 Then 
				StartIndex = 10
			Else 
                ' Requests for other addresses are ignored quietly, apart from a debug log entry.
                If ActivityLog.Logger IsNot Nothing Then ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "AFS Unit Not addressed.")
                ProcessMessage = Nothing
				Exit Function
			End If
			If moController Is Nothing Then
                If ActivityLog.Logger IsNot Nothing Then ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "AFS No Controller Object")
                ProcessMessage = Nothing
				Exit Function
			End If
			If Not moController.Active Then
                If ActivityLog.Logger IsNot Nothing Then ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "AFS Controller Inactive")
                ProcessMessage = Nothing
				Exit Function
			End If
			RspStr = ""
			' Read requests produce table replies of one header byte (address + bank + 128, e.g. 4
			' + 1 + 128 = 133), a 10-character label, ten 7-character loop fields and a carriage
			' return, 82 characters in all. Inactive loops get 7 spaces so the columns stay
			' aligned.
			If Msg(1) = 82 Then
				If Msg(2) = 65 Then
					RspStr = Chr(miSlaveAddress + (StartIndex \ 10) + 128)
					RspStr = RspStr & "Loop      "
					For LoopCount = StartIndex To StartIndex + 9
						If moController.Loops(LoopCount).Active Then
							RspStr = RspStr & FillField(moController.Loops(LoopCount).LpName)
						Else
							RspStr = RspStr & Space(7)
						End If
					Next LoopCount
					RspStr = RspStr & Chr(13)
				ElseIf Msg(2) = 76 Then 
					RspStr = Chr(miSlaveAddress + (StartIndex \ 10) + 128)
					RspStr = RspStr & "Main Unit "
					For LoopCount = StartIndex To StartIndex + 9
						If moController.Loops(LoopCount).Active Then
							RspStr = RspStr & FillField(moController.Loops(LoopCount).Units)
						Else
							RspStr = RspStr & Space(7)
						End If
					Next LoopCount
					RspStr = RspStr & Chr(13)
				ElseIf Msg(2) = 74 Then
					RspStr = Chr(miSlaveAddress + (StartIndex \ 10) + 128)
					RspStr = RspStr & "Control   "
					For LoopCount = StartIndex To StartIndex + 9
						If moController.Loops(LoopCount).Active Then
							' Each mode code maps to a fixed 7-character label, and unknown codes
							' become blanks.
							CtrlMode = moController.Loops(LoopCount).ControlMode
							LoopType = moController.Loops(LoopCount).LoopType
							OutputADevice = moController.Loops(LoopCount).OutputADevice
							If (CtrlMode = 0) Then
								RspStr = RspStr & "Off    "
							ElseIf CtrlMode = 1 Then 
								' A mode 1 loop cascaded from loop 1 to 31 shows the source loop's
								' name instead of Auto; 0 means no cascade.
								If (moController.Loops(LoopCount).CascadeFrom > 0 And moController.Loops(LoopCount).CascadeFrom < 32) Then
									RspStr = RspStr & FillField(moController.Loops(moController.Loops(LoopCount).CascadeFrom).LpName)
								Else
									RspStr = RspStr & "Auto   "
								End If
							ElseIf CtrlMode = 3 Then 
								RspStr = RspStr & "Foam   "
							ElseIf CtrlMode = 2 Then 
								RspStr = RspStr & "Manual "
							ElseIf CtrlMode = 4 Then 
								RspStr = RspStr & "WetOn  "
							ElseIf CtrlMode = 5 Then 
								RspStr = RspStr & "WetOff "
							ElseIf CtrlMode = 7 Then 
								RspStr = RspStr & "4-Gas  "
							ElseIf CtrlMode = 6 Then 
								RspStr = RspStr & "O2Enrh "
							ElseIf CtrlMode = 8 Then 
								RspStr = RspStr & "Demand "
							ElseIf (CtrlMode = 11) Then 
								RspStr = RspStr & "Auto   "
							ElseIf (CtrlMode = 15) Then 
								RspStr = RspStr & "Mix    "
							ElseIf (CtrlMode = 9) Then 
								' For gas modes 9, 14, 10 and 16, a loop of type 5 on the listed
								' output device reports Off instead of the gas label.
								If LoopType = 5 And OutputADevice = 0 Then
									RspStr = RspStr & "Off    "
								Else
									RspStr = RspStr & "3-Gas  "
								End If
							ElseIf (CtrlMode = 14) Then 
								If LoopType = 5 And OutputADevice = 1 Then
									RspStr = RspStr & "Off    "
								Else
									RspStr = RspStr & "3-Gas  "
								End If
							ElseIf (CtrlMode = 10) Then 
								If LoopType = 5 And OutputADevice = 1 Then
									RspStr = RspStr & "Off    "
								Else
									RspStr = RspStr & "3-Gas  "
								End If
							ElseIf (CtrlMode = 16) Then 
								If LoopType = 5 And (OutputADevice = 0 Or OutputADevice = 3) Then
									RspStr = RspStr & "Off    "
								Else
									RspStr = RspStr & "2-Gas  "
								End If
							Else
								RspStr = RspStr & Space(7)
							End If
						Else
							RspStr = RspStr & Space(7)
						End If
					Next LoopCount
					RspStr = RspStr & Chr(13)
				ElseIf Msg(2) = 68 Then 
					RspStr = Chr(miSlaveAddress + (StartIndex \ 10) + 128)
					RspStr = RspStr & "OP Points "
					If Not (moController Is Nothing) And moController.Active Then
						For LoopCount = StartIndex To StartIndex + 9
							If moController.Loops(LoopCount).Active Then
								' CStr of the setpoint can be longer than six characters, and
								' FillField keeps only the first six, so 12.3456 shows as 12.345.
								TmpStr = CStr(moController.Loops(LoopCount).SetPoint)
								RspStr = RspStr & FillField(TmpStr)
							Else
								RspStr = RspStr & Space(7)
							End If
						Next LoopCount
						RspStr = RspStr & Chr(13)
					Else
						RspStr = RspStr & Space(70) & Chr(13)
					End If
				ElseIf Msg(2) = 69 Then
					RspStr = Chr(miSlaveAddress + (StartIndex \ 10) + 128)
					RspStr = RspStr & "Output %  "
					If Not (moController Is Nothing) And moController.Active Then
						For LoopCount = StartIndex To StartIndex + 9
							If moController.Loops(LoopCount).Active Then
								TmpStr = CStr(moController.Loops(LoopCount).OutPercent)
								RspStr = RspStr & FillField(TmpStr)
							Else
								RspStr = RspStr & Space(7)
							End If
						Next LoopCount
						RspStr = RspStr & Chr(13)
					Else
						RspStr = RspStr & Space(70) & Chr(13)
					End If
				ElseIf Msg(2) = 67 Then
					RspStr = Chr(miSlaveAddress + (StartIndex \ 10) + 128)
					RspStr = RspStr & "Cur:Value "
					If Not (moController Is Nothing) And moController.Active Then
						For LoopCount = StartIndex To StartIndex + 9
							If moController.Loops(LoopCount).Active Then
								TmpStr = CStr(moController.Loops(LoopCount).CurrValue)
								RspStr = RspStr & FillField(TmpStr)
							Else
								RspStr = RspStr & Space(7)
							End If
						Next LoopCount
						RspStr = RspStr & Chr(13)
					Else
						RspStr = RspStr & Space(70) & Chr(13)
					End If
				ElseIf Msg(2) = 85 Then
					' Unit info ignores the bank and always puts the base address in its header.
					RspStr = Chr(miSlaveAddress + 128)
					RspStr = RspStr & "Unit Info "
					If Not (moController Is Nothing) Then
						TmpStr = moController.UnitName
						' Each of the four fields is cut or padded to exactly 16 characters, so 1
						' + 10 + 64 + 6 spaces + 1 gives the same 82-character length as the table
						' replies.
						If Len(TmpStr) >= 16 Then
							TmpStr = Left(TmpStr, 16)
						Else
							TmpStr = TmpStr & Space(16 - Len(TmpStr))
						End If
						RspStr = RspStr & TmpStr
						If moController.UnitType = 0 Then
							TmpStr = "BF310"
						ElseIf moController.UnitType = 1 Then 
							TmpStr = "BF415"
						ElseIf moController.UnitType = 2 Then 
							TmpStr = "BF510"
						Else
							TmpStr = "Unknown"
						End If
						If Len(TmpStr) >= 16 Then
							TmpStr = Left(TmpStr, 16)
						Else
							TmpStr = TmpStr & Space(16 - Len(TmpStr))
						End If
						RspStr = RspStr & TmpStr
						TmpStr = moController.MainVersion
						If Len(TmpStr) >= 16 Then
							TmpStr = Left(TmpStr, 16)
						Else
							TmpStr = TmpStr & Space(16 - Len(TmpStr))
						End If
						RspStr = RspStr & TmpStr
						TmpStr = moController.ControlBus.Version
						If Len(TmpStr) >= 16 Then
							TmpStr = Left(TmpStr, 16)
						Else
							TmpStr = TmpStr & Space(16 - Len(TmpStr))
						End If
						RspStr = RspStr & TmpStr & Space(6) & Chr(13)
					Else
						RspStr = RspStr & Space(70) & Chr(13)
					End If
				End If
				' A read with an unknown third byte leaves RspStr empty, so it is logged and
				' dropped.
				If RspStr = "" Then 
                    If ActivityLog.Logger IsNot Nothing Then ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "AFS message unrecognized - " & Chr(Msg(1)) & Chr(Msg(2)))
                    ProcessMessage = Nothing
					Exit Function
				End If

				' Copies each character code into one byte. RspStr is never empty here, so the
				' array has at least one element.
				ReDim RspMsg(Len(RspStr) - 1)
				For n = 1 To Len(RspStr)
					RspMsg(n - 1) = Asc(Mid(RspStr, n, 1))
				Next n
				ProcessMessage = RspMsg
			ElseIf Msg(1) = 76 Then 
				' Lock commands set or query the controller's OITLocked flag. Set and clear reply
				' with the base-address header and byte 6, and the query replies with Locked=1 or
				' Locked=0 and a carriage return.
				If Msg(2) = 49 Then
					moController.OITLocked = True
					RspStr = Chr(miSlaveAddress + 128) & Chr(6)
				ElseIf Msg(2) = 48 Then
					moController.OITLocked = False
					RspStr = Chr(miSlaveAddress + 128) & Chr(6)
				ElseIf Msg(2) = 63 Then
					If moController.OITLocked Then
						RspStr = Chr(miSlaveAddress + 128) & "Locked=1" & Chr(13)
					Else
						RspStr = Chr(miSlaveAddress + 128) & "Locked=0" & Chr(13)
					End If
				End If
				If RspStr = "" Then 
                    If ActivityLog.Logger IsNot Nothing Then ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "AFS message unrecognized - " & Chr(Msg(1)) & Chr(Msg(2)))
                    ProcessMessage = Nothing
					Exit Function
				End If

				ReDim RspMsg(Len(RspStr) - 1)
				For n = 1 To Len(RspStr)
					RspMsg(n - 1) = Asc(Mid(RspStr, n, 1))
				Next n
				ProcessMessage = RspMsg
			ElseIf Msg(1) = 77 Then 
				If Msg(2) = 83 Or Msg(2) = 79 Then
					' Setpoint writes read ten 6-character fields at a stride of 7 starting at
					' byte 11, matching the read layout. Loop x uses bytes 11+7x to 16+7x, so the
					' request must reach byte 79, and a shorter one throws into the Catch.
					For x = 0 To 9
						TmpStr = ""
						For n = 11 To 16
							TmpStr = TmpStr & Chr(Msg((x * 7) + n))
						Next n
						' Non-numeric fields and inactive loops are skipped without error, and the
						' acknowledgement is still sent.
						If IsNumeric(TmpStr) Then
							If moController.Loops(StartIndex + x).Active Then
								moController.Loops(StartIndex + x).SetPoint = CSng(TmpStr)
                                If ActivityLog.Logger IsNot Nothing Then ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "AFS Change setpoint loop " & CStr(StartIndex + x) & " setpoint " & TmpStr)
                            End If
						End If
					Next x
					' The acknowledgement header carries the bank offset, unlike the lock and unit
					' info replies.
					RspStr = Chr(miSlaveAddress + StartIndex \ 10 + 128) & Chr(6)
				ElseIf Msg(2) = 67 Then
					' Third byte 67 is only acknowledged; nothing changes.
					RspStr = Chr(miSlaveAddress + StartIndex \ 10 + 128) & Chr(6)
				End If
				If RspStr = "" Then 
                    If ActivityLog.Logger IsNot Nothing Then ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "AFS Msg Unrecognized - " & Chr(Msg(1)) & Chr(Msg(2)))
                    ProcessMessage = Nothing
					Exit Function
				End If

				ReDim RspMsg(Len(RspStr) - 1)
				For n = 1 To Len(RspStr)
					RspMsg(n - 1) = Asc(Mid(RspStr, n, 1))
				Next n
				ProcessMessage = RspMsg
			Else
                ' Any other second byte is an unknown command class; it is logged with both
                ' command bytes and returns Nothing.
                If ActivityLog.Logger IsNot Nothing Then ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.DEBUG, clsQUAVOVEXEventLogger.LogTargets.FILE, "AFS Cmd Unrecognozed - " & Chr(Msg(1)) & Chr(Msg(2)))
                ProcessMessage = Nothing
			End If
		Catch excep As Exception
            ' Any exception, such as an index past the loop array or a short request, is logged,
            ' and the caller receives Nothing because the result was never assigned.
            If ActivityLog.Logger IsNot Nothing Then ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, excep.ToString & " " & excep.StackTrace)
        End Try
	End Function
	
	''' <summary>
	''' Always yields 7 characters on success: the first six of the input padded with spaces, plus
	''' one separating space. "Temperature" gives "Temper " and "" gives seven spaces.
	''' </summary>
	Private Function FillField(ByVal InpStr As String) As String
		Try
			Dim FldLen As Integer
			Dim RetStr As String

			RetStr = Left(InpStr, 6)

			FldLen = Len(RetStr)
			If FldLen < 6 Then RetStr = RetStr & Space(6 - FldLen)

			FillField = RetStr & " "
		Catch excep As Exception
            If ActivityLog.Logger IsNot Nothing Then ActivityLog.Logger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, excep.ToString & " " & excep.StackTrace)
		End Try
	End Function
End Class
