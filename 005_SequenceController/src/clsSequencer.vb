Option Explicit On

Imports B310CTRL
Imports System.Xml

Partial Public Class clsSequencer
    ''' <summary>
    ''' One-based number of the active phase, so phase N lives at mPhases(N - 1). Start launches the
    ''' sequence only from phase 1, and the trigger and output routines do nothing while the value
    ''' is outside 1..count.
    ''' </summary>
    Private mPhaseNum As Integer = 1
    ''' <summary>
    ''' Time spent in the current phase, summed from the Increment values passed to TickNSecond.
    ''' Every phase change and every tick in a START phase put it back to 0.
    ''' </summary>
    Private mPhaseTimer As Integer = 0

    ''' <summary>
    ''' Source of loop readings for triggers and CTRL outputs. Loops are addressed by index 0
    ''' through 31 throughout this class.
    ''' </summary>
    Private mCtrlrObj As clsB310Controller

    ''' <summary>
    ''' Phase table, indexed from zero, while phase numbers everywhere else count from one.
    ''' </summary>
    Private mPhases() As clsPhase
    ''' <summary>
    ''' Output devices, indexed from zero here but from one in each phase's OutMode and OutPct lists, so
    ''' device N pairs with OutMode(N + 1).
    ''' </summary>
    Private mOutputs() As clsOutputCtrl

    ''' <summary>
    ''' Startup hold: TickNSecond ignores time until this has been counted down. With Increment 5,
    ''' the first four ticks do nothing. Nothing in this class resets it.
    ''' </summary>
    Private mInitDelay As Integer = 20


    ''' <summary>
    ''' Path the state is saved to on each phase change, on Start and on Abort. While it is empty,
    ''' nothing is written.
    ''' </summary>
    Private mSeqFile As String


    ''' <summary>
    ''' Loads a configuration from file and binds every output to the controller. If the file yields
    ''' no outputs or no phases, it shows a message and then throws, so the caller never receives a
    ''' half-built object.
    ''' </summary>
    Public Sub New(ByVal CtrlrObj As clsB310Controller, _
                   ByVal SeqCfgFile As String)

        mCtrlrObj = CtrlrObj

        ReadSeqConfig(SeqCfgFile)

        ' Or evaluates both sides. That does no harm here, since both sides are only tested
        ' against Nothing.
        If mOutputs Is Nothing Or mPhases Is Nothing Then
            MsgBox("The file " & SeqCfgFile & _
                   " does not contain valid sequence " & _
                   "controller definiton information.", _
                   MsgBoxStyle.OKOnly, _
                   "Sequence Controller Configuration Utility")
            Throw New ApplicationException("Invalid sequence configuration file.")

        Else
            Dim N As Integer

            ' The outputs are handed the controller reference here and again in ReConfig.
            For N = 0 To UBound(mOutputs)
                mOutputs(N).Ctrlr = mCtrlrObj
            Next

        End If

    End Sub

    ''' <summary>
    ''' Picks the phase to resume in after power-up: the smallest AbortPhase among phases at array
    ''' indices 1 through count - 2, falling back to count + 1 when none is smaller. For five phases
    ''' whose entries at indices 1 to 3 abort to 9, 4 and 7, the result is 4. Nothing is saved here.
    ''' </summary>
    Public Sub PwrUpStart()

        Dim minPhase As Integer
        Dim N As Integer

        minPhase = UBound(mPhases) + 1

        For N = 1 To UBound(mPhases) - 1
            If mPhases(N).AbortPhase < minPhase Then minPhase = mPhases(N).AbortPhase
        Next

        mPhaseNum = minPhase

    End Sub


    ''' <summary>
    ''' Builds a blank configuration of the given size, with default outputs and with phases each
    ''' sized for NumDevices outputs. No controller is attached and no file is read.
    ''' </summary>
    Public Sub New(ByVal NumPhases As Integer, _
                   ByVal NumDevices As Integer)

        Dim N As Integer
        Dim N2 As Integer

        ' ReDim takes the upper bound rather than the count, hence the minus one.
        ReDim mOutputs(NumDevices - 1)

        For N = 0 To NumDevices - 1
            mOutputs(N) = New clsOutputCtrl
        Next

        ReDim mPhases(NumPhases - 1)

        For N2 = 0 To NumPhases - 1
            mPhases(N2) = New clsPhase(NumDevices)
        Next

    End Sub


    Public ReadOnly Property CurrentPhase() As Integer
        Get
            Return mPhaseNum
        End Get
    End Property

    Public ReadOnly Property CurrentPhaseTimer() As Integer
        Get
            Return mPhaseTimer
        End Get
    End Property


    ''' <summary>
    ''' Default indexer taking a one-based device number. Any number outside 1..count returns
    ''' Nothing rather than raising an exception, so callers must test the result.
    ''' </summary>
    Default Public ReadOnly Property Output(ByVal Index As Integer) As clsOutputCtrl

        Get

            If Index < 1 Then
                Return Nothing

            ElseIf Index > UBound(mOutputs) + 1 Then
                Return Nothing

            Else
                Return mOutputs(Index - 1)

            End If

        End Get

    End Property

    ''' <summary>
    ''' The same one-based lookup for phases, again returning Nothing for out-of-range numbers.
    ''' </summary>
    Public ReadOnly Property Phase(ByVal Index As Integer) As clsPhase
        Get

            If Index < 1 Then
                Return Nothing

            ElseIf Index > UBound(mPhases) + 1 Then
                Return Nothing

            Else
                Return mPhases(Index - 1)

            End If

        End Get
    End Property


    ''' <summary>
    ''' Releases every output back to its default behaviour before dropping the old tables, so no
    ''' device stays forced at a duty from the previous configuration. Only then does it read the
    ''' new file.
    ''' </summary>
    Public Sub ReConfig(ByVal SeqCfgFile As String)

        Dim N As Integer

        If Not mOutputs Is Nothing Then
            For N = 0 To UBound(mOutputs)
                mOutputs(N).ReleaseOutput()
                mOutputs(N) = Nothing
            Next
            mOutputs = Nothing
        End If

        If Not mPhases Is Nothing Then
            For N = 0 To UBound(mPhases)
                mPhases(N) = Nothing
            Next
            mPhases = Nothing
        End If

        ReadSeqConfig(SeqCfgFile)

        If Not mOutputs Is Nothing Then
            For N = 0 To UBound(mOutputs)
                mOutputs(N).Ctrlr = mCtrlrObj
            Next
        End If

    End Sub

    Public Sub Start()

        ' From any phase other than 1 the call does nothing, so a running sequence cannot be
        ' relaunched without ResetSeq first.
        If mPhaseNum <> 1 Then Exit Sub

        ' Jumps straight to phase 1's NextPhase and restarts the phase clock. Phase 1's own
        ' trigger is never evaluated on this path.
        mPhaseNum = mPhases(0).NextPhase
        mPhaseTimer = 0
        If mSeqFile <> "" Then WriteSeqConfig(mSeqFile)

    End Sub

    ''' <summary>
    ''' Returns to phase 1 only. The phase timer, the init delay and the saved file are left as they
    ''' are, and outputs follow phase 1's pattern from the next counted tick.
    ''' </summary>
    Public Sub ResetSeq()
        mPhaseNum = 1
    End Sub


    Public Sub Abort()

        ' mPhaseNum must lie within 1..count here, because it indexes the table directly with no
        ' range check.
        mPhaseNum = mPhases(mPhaseNum - 1).AbortPhase
        If mSeqFile <> "" Then WriteSeqConfig(mSeqFile)

    End Sub


    ''' <summary>
    ''' Advances the sequence by Increment time units. Time goes first to the init delay; after that
    ''' it is added to the phase timer, the trigger is evaluated and the outputs are driven. Because
    ''' the trigger runs before the outputs, the outputs always reflect the phase chosen on this
    ''' same tick.
    ''' </summary>
    Public Sub TickNSecond(ByVal Increment As Integer)

        If mInitDelay > 0 Then
            ' The tick that takes the delay to zero or below is not itself counted toward the
            ' phase timer.
            mInitDelay = mInitDelay - Increment
        Else
            mPhaseTimer = mPhaseTimer + Increment
            CheckPhaseTrigger()
            SetPhaseOutputs()
        End If

    End Sub


    ''' <summary>
    ''' Decides whether the current phase is complete according to its TrigMode, and if so moves to
    ''' its NextPhase and zeroes the timer, with at most one transition per call. Modes ending in G
    ''' compare with &gt;= and those ending in L with &lt;=. CV modes use the loop's current value,
    ''' while ERR modes use SetPoint minus current value. T_OR modes advance on elapsed time or on
    ''' the loop condition; T_AND modes need the time first and then the condition.
    ''' </summary>
    Private Sub CheckPhaseTrigger()

        Dim N As Integer
        Dim _PrevPhase As Integer
        Dim strSterilCheck As String
        Dim strTrigMode As String

        ' Kept so that the file is saved only when this call actually changed the phase.
        _PrevPhase = mPhaseNum

        ' With a phase number outside the table there is nothing to evaluate, and the sequence
        ' stays put until it is reset or aborted.
        If mPhaseNum <= 0 Then Exit Sub
        If mPhaseNum - 1 > UBound(mPhases) Then Exit Sub
        ' Mode matching ignores case. An unknown mode falls through to Case Else and advances at
        ' once.
        strTrigMode = UCase(mPhases(mPhaseNum - 1).TrigMode)

        Select Case strTrigMode
            ' A START phase never advances by itself and holds its clock at 0; only Start leaves
            ' it.
            Case "START"
                mPhaseTimer = 0

            Case "TIME"
                ' PhaseTime is in the same units as Increment. With PhaseTime 60 and Increment 1,
                ' the move happens on the 60th counted tick.
                If mPhaseTimer >= mPhases(mPhaseNum - 1).PhaseTime Then
                    mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                    mPhaseTimer = 0
                End If

                ' This reads the name of whichever phase is current after the time check. On the
                ' tick a transition occurs, it therefore tests the newly entered phase.
                strSterilCheck = ""
                If mPhaseNum > 0 AndAlso mPhaseNum - 1 <= UBound(mPhases) Then
                    strSterilCheck = UCase(mPhases(mPhaseNum - 1).Name)
                End If

                ' In a phase named STERIL (matched after upper-casing), the first temperature
                ' loop (LT_TEMP) is compared with that phase's TrigValue.
                If strSterilCheck = "STERIL" AndAlso Not mCtrlrObj Is Nothing Then
                    Dim Loop549 As Integer = -1
                    For N = 0 To 31
                        If mCtrlrObj.Loops(N).LoopType = clsB310Loop.LpType.LT_TEMP Then
                            Loop549 = N
                            Exit For
                        End If
                    Next

                    If Loop549 >= 0 Then
                        Dim SP As Single = mPhases(mPhaseNum - 1).TrigValue
                        Dim Loop549CurrValue As Single
                        Loop549CurrValue = mCtrlrObj.Loops(Loop549).CurrValue

                        ' Each tick with the reading below TrigValue adds to ErrorCount, and any
                        ' reading at or above it clears the count. After more than five low
                        ' readings in a row, every further low tick puts the phase timer back to
                        ' 0, so the phase's time only runs while the reading holds. For example,
                        ' the sixth low tick in a row restarts the clock.
                        If SP > Loop549CurrValue Then
                            mPhases(mPhaseNum - 1).ErrorCount += 1
                            If mPhases(mPhaseNum - 1).ErrorCount > 5 Then
                                mPhaseTimer = 0
                            End If
                        Else
                            mPhases(mPhaseNum - 1).ErrorCount = 0
                        End If
                    End If

                End If

            Case "CVG"
                ' TrigLoop names the controller loop to watch. A value outside 0..31 means no
                ' loop, and the phase advances immediately.
                N = mPhases(mPhaseNum - 1).TrigLoop
                If N >= 0 And N < 32 Then
                    Dim CurrValue As Single
                    ' Without a controller, the condition can never be met and the phase waits
                    ' indefinitely.
                    If Not mCtrlrObj Is Nothing Then
                        CurrValue = mCtrlrObj.Loops(N).CurrValue
                        If CurrValue >= mPhases(mPhaseNum - 1).TrigValue Then
                            mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                            mPhaseTimer = 0
                        End If
                    End If
                Else
                    mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                    mPhaseTimer = 0
                End If

            Case "CVL"
                N = mPhases(mPhaseNum - 1).TrigLoop
                If N >= 0 And N < 32 Then
                    Dim CurrValue As Single
                    If Not mCtrlrObj Is Nothing Then
                        CurrValue = mCtrlrObj.Loops(N).CurrValue
                        If CurrValue <= mPhases(mPhaseNum - 1).TrigValue Then
                            mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                            mPhaseTimer = 0
                        End If
                    End If
                Else
                    mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                    mPhaseTimer = 0
                End If

            Case "ERRG"
                N = mPhases(mPhaseNum - 1).TrigLoop
                If N >= 0 And N < 32 Then
                    Dim ErrValue As Single
                    If Not mCtrlrObj Is Nothing Then
                        ' Error is SetPoint minus the current value, so it is positive when the
                        ' reading is below target. SetPoint 250 with a reading of 242 gives 8,
                        ' which satisfies ERRG with TrigValue 5.
                        ErrValue = mCtrlrObj.Loops(N).SetPoint - _
                                   mCtrlrObj.Loops(N).CurrValue
                        If ErrValue >= mPhases(mPhaseNum - 1).TrigValue Then
                            mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                            mPhaseTimer = 0
                        End If
                    End If
                Else
                    mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                    mPhaseTimer = 0
                End If

            Case "ERRL"
                N = mPhases(mPhaseNum - 1).TrigLoop
                If N >= 0 And N < 32 Then
                    Dim ErrValue As Single
                    If Not mCtrlrObj Is Nothing Then
                        ErrValue = mCtrlrObj.Loops(N).SetPoint - _
                                   mCtrlrObj.Loops(N).CurrValue
                        ' ERRL advances once the error has shrunk to TrigValue or below. With
                        ' TrigValue 2 and SetPoint 250, the reading must reach 248.
                        If ErrValue <= mPhases(mPhaseNum - 1).TrigValue Then
                            mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                            mPhaseTimer = 0
                        End If
                    End If
                Else
                    mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                    mPhaseTimer = 0
                End If

            Case "T_OR_CVG"
                ' Elapsed time alone is enough here; the loop is only consulted while time
                ' remains.
                If mPhaseTimer >= mPhases(mPhaseNum - 1).PhaseTime Then
                    mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                    mPhaseTimer = 0
                Else
                    N = mPhases(mPhaseNum - 1).TrigLoop
                    If N >= 0 And N < 32 Then
                        Dim CurrValue As Single
                        If Not mCtrlrObj Is Nothing Then
                            CurrValue = mCtrlrObj.Loops(N).CurrValue
                            If CurrValue >= mPhases(mPhaseNum - 1).TrigValue Then
                                mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                                mPhaseTimer = 0
                            End If
                        End If
                    Else
                        mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                        mPhaseTimer = 0
                    End If
                End If

            Case "T_OR_CVL"
                If mPhaseTimer >= mPhases(mPhaseNum - 1).PhaseTime Then
                    mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                    mPhaseTimer = 0
                Else
                    N = mPhases(mPhaseNum - 1).TrigLoop
                    If N >= 0 And N < 32 Then
                        Dim CurrValue As Single
                        If Not mCtrlrObj Is Nothing Then
                            CurrValue = mCtrlrObj.Loops(N).CurrValue
                            If CurrValue <= mPhases(mPhaseNum - 1).TrigValue Then
                                mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                                mPhaseTimer = 0
                            End If
                        End If
                    Else
                        mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                        mPhaseTimer = 0
                    End If
                End If

            Case "T_AND_CVG"
                ' Both conditions are required. Once the time has elapsed, the loop is checked on
                ' each tick until it satisfies the value.
                If mPhaseTimer >= mPhases(mPhaseNum - 1).PhaseTime Then
                    N = mPhases(mPhaseNum - 1).TrigLoop
                    If N >= 0 And N < 32 Then
                        Dim CurrValue As Single
                        If Not mCtrlrObj Is Nothing Then
                            CurrValue = mCtrlrObj.Loops(N).CurrValue
                            If CurrValue >= mPhases(mPhaseNum - 1).TrigValue Then
                                mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                                mPhaseTimer = 0
                            End If
                        End If
                    Else
                        ' With no valid loop, an AND mode behaves like a plain TIME phase.
                        mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                        mPhaseTimer = 0
                    End If
                End If

            Case "T_AND_CVL"
                If mPhaseTimer >= mPhases(mPhaseNum - 1).PhaseTime Then
                    N = mPhases(mPhaseNum - 1).TrigLoop
                    If N >= 0 And N < 32 Then
                        Dim CurrValue As Single
                        If Not mCtrlrObj Is Nothing Then
                            CurrValue = mCtrlrObj.Loops(N).CurrValue
                            If CurrValue <= mPhases(mPhaseNum - 1).TrigValue Then
                                mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                                mPhaseTimer = 0
                            End If
                        End If
                    Else
                        mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                        mPhaseTimer = 0
                    End If
                End If

            Case "T_OR_ERRL"
                If mPhaseTimer >= mPhases(mPhaseNum - 1).PhaseTime Then
                    mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                    mPhaseTimer = 0
                Else
                    N = mPhases(mPhaseNum - 1).TrigLoop
                    If N >= 0 And N < 32 Then
                        Dim ErrValue As Single
                        If Not mCtrlrObj Is Nothing Then
                            ErrValue = mCtrlrObj.Loops(N).SetPoint - _
                                      mCtrlrObj.Loops(N).CurrValue
                            If ErrValue <= mPhases(mPhaseNum - 1).TrigValue Then
                                mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                                mPhaseTimer = 0
                            End If
                        End If
                    Else
                        mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                        mPhaseTimer = 0
                    End If
                End If

            Case "T_AND_ERRL"
                If mPhaseTimer >= mPhases(mPhaseNum - 1).PhaseTime Then
                    N = mPhases(mPhaseNum - 1).TrigLoop
                    If N >= 0 And N < 32 Then
                        Dim ErrValue As Single
                        If Not mCtrlrObj Is Nothing Then
                            ErrValue = mCtrlrObj.Loops(N).SetPoint - _
                                       mCtrlrObj.Loops(N).CurrValue
                            If ErrValue <= mPhases(mPhaseNum - 1).TrigValue Then
                                mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                                mPhaseTimer = 0
                            End If
                        End If
                    Else
                        mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                        mPhaseTimer = 0
                    End If
                End If

            Case "T_OR_ERRG"
                If mPhaseTimer >= mPhases(mPhaseNum - 1).PhaseTime Then
                    mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                    mPhaseTimer = 0
                Else
                    N = mPhases(mPhaseNum - 1).TrigLoop
                    If N >= 0 And N < 32 Then
                        Dim ErrValue As Single
                        If Not mCtrlrObj Is Nothing Then
                            ErrValue = mCtrlrObj.Loops(N).SetPoint - _
                                       mCtrlrObj.Loops(N).CurrValue
                            If ErrValue >= mPhases(mPhaseNum - 1).TrigValue Then
                                mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                                mPhaseTimer = 0
                            End If
                        End If
                    Else
                        mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                        mPhaseTimer = 0
                    End If
                End If

            Case "T_AND_ERRG"
                If mPhaseTimer >= mPhases(mPhaseNum - 1).PhaseTime Then
                    N = mPhases(mPhaseNum - 1).TrigLoop
                    If N >= 0 And N < 32 Then
                        Dim ErrValue As Single
                        If Not mCtrlrObj Is Nothing Then
                            ErrValue = mCtrlrObj.Loops(N).SetPoint - _
                                       mCtrlrObj.Loops(N).CurrValue
                            If ErrValue >= mPhases(mPhaseNum - 1).TrigValue Then
                                mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                                mPhaseTimer = 0
                            End If
                        End If
                    Else
                        mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                        mPhaseTimer = 0
                    End If
                End If

            Case Else
                ' Any unrecognised or empty mode moves on at the next counted tick, so a phase
                ' with a misspelt mode is skipped.
                mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                mPhaseTimer = 0

        End Select

        ' Saving only on a change keeps the file's CurrentPhase in step without rewriting it on
        ' every tick.
        If mPhaseNum <> _PrevPhase Then
            If mSeqFile <> "" Then WriteSeqConfig(mSeqFile)
        End If

    End Sub


    ''' <summary>
    ''' Applies the current phase's output pattern to every device on each counted tick. OFF forces
    ''' duty 0; ON forces OutPct percent of the device's Period; CTRL forces that duty while the
    ''' device's loop reads below CtrlSP and 0 otherwise; DEF releases the device. Any other mode
    ''' leaves the device untouched. The device named TY-5H is handled last, because its duty
    ''' depends on what FY-23A did in this pass.
    ''' </summary>
    Private Sub SetPhaseOutputs()

        Dim PwrRlyOutputOn As Boolean
        Dim strPrevName As String
        Dim pwrRelayOut As Integer = -1
        Dim N As Integer
        Dim outCtrlLp As Integer
        Dim OutStat As String
        Dim outPct As Single

        If mPhaseNum <= 0 Then Exit Sub
        If mPhaseNum - 1 > UBound(mPhases) Then Exit Sub

        ' Becomes True when FY-23A is set ON, or is actively driven under CTRL, during this pass.
        ' It then holds TY-5H at duty 0 in every mode, including DEF.
        PwrRlyOutputOn = False

        For N = 0 To UBound(mOutputs)
            strPrevName = mOutputs(N).Name

            ' Only the position is recorded. If several outputs share this name, the last one
            ' found is handled below and the others get no update this tick.
            If UCase(strPrevName) = "TY-5H" Then
                pwrRelayOut = N
                Continue For
            End If

            OutStat = UCase(mPhases(mPhaseNum - 1).OutMode(N + 1))
            outPct = mPhases(mPhaseNum - 1).OutPct(N + 1)

            Select Case OutStat
                Case "OFF"
                    mOutputs(N).Duty = 0
                    mOutputs(N).OverrideOutput()

                Case "ON"
                    ' Duty is Period scaled by the percentage and rounded by CInt, which rounds
                    ' halves to even. Period 10 at 25 percent gives 2.5, which becomes 2; at 35
                    ' percent it gives 3.5, which becomes 4.
                    mOutputs(N).Duty = CInt(mOutputs(N).Period * outPct / 100)
                    mOutputs(N).OverrideOutput()
                    If UCase(strPrevName) = "FY-23A" Then PwrRlyOutputOn = True

                Case "CTRL"
                    ' CTRL mode uses the device's own CtrlLoop and CtrlSP; the phase's TrigLoop
                    ' plays no part.
                    outCtrlLp = mOutputs(N).CtrlLoop

                    ' An out-of-range loop or a missing controller leaves the device forced to
                    ' zero rather than released.
                    If outCtrlLp < 0 Or outCtrlLp >= 32 Then
                        mOutputs(N).Duty = 0

                    ElseIf mCtrlrObj Is Nothing Then
                        mOutputs(N).Duty = 0

                    Else
                        ' On/off control: the full phase percentage while the reading is below the
                        ' set point, and zero at or above it.
                        If mOutputs(N).CtrlSP > mCtrlrObj.Loops(outCtrlLp).CurrValue Then
                            mOutputs(N).Duty = CInt(mOutputs(N).Period * outPct / 100)
                            If UCase(strPrevName) = "FY-23A" Then PwrRlyOutputOn = True

                        Else
                            mOutputs(N).Duty = 0

                        End If
                    End If

                    ' The override is applied in every CTRL outcome, including the zero-duty ones.
                    mOutputs(N).OverrideOutput()

                Case "DEF"
                    ' Release hands the device back to its default behaviour; no duty is set.
                    mOutputs(N).ReleaseOutput()

            End Select

        Next

        ' Runs only when a TY-5H device exists. Otherwise PwrRlyOutputOn has no effect.
        If pwrRelayOut >= 0 Then

            OutStat = UCase(mPhases(mPhaseNum - 1).OutMode(pwrRelayOut + 1))
            outPct = mPhases(mPhaseNum - 1).OutPct(pwrRelayOut + 1)

            Select Case OutStat
                Case "OFF"
                    mOutputs(pwrRelayOut).Duty = 0
                    mOutputs(pwrRelayOut).OverrideOutput()

                Case "ON"
                    ' While FY-23A is on, TY-5H is forced to 0 even though its own mode says ON,
                    ' so the two are never driven together from here.
                    If PwrRlyOutputOn = True Then
                        mOutputs(pwrRelayOut).Duty = 0
                    Else
                        mOutputs(pwrRelayOut).Duty = CInt(mOutputs(pwrRelayOut).Period * outPct / 100)
                    End If
                    mOutputs(pwrRelayOut).OverrideOutput()

                Case "CTRL"
                    outCtrlLp = mOutputs(pwrRelayOut).CtrlLoop

                    If outCtrlLp < 0 Or outCtrlLp >= 32 Then
                        mOutputs(pwrRelayOut).Duty = 0
                    ElseIf mCtrlrObj Is Nothing Then
                        mOutputs(pwrRelayOut).Duty = 0
                    Else
                        If mOutputs(pwrRelayOut).CtrlSP > mCtrlrObj.Loops(outCtrlLp).CurrValue Then
                            If PwrRlyOutputOn = True Then
                                mOutputs(pwrRelayOut).Duty = 0
                            Else
                                mOutputs(pwrRelayOut).Duty = CInt(mOutputs(pwrRelayOut).Period * outPct / 100)
                            End If
                        Else
                            mOutputs(pwrRelayOut).Duty = 0
                        End If
                    End If

                    mOutputs(pwrRelayOut).OverrideOutput()

                ' Even DEF is overridden to 0 while FY-23A is on; the device is released only when
                ' FY-23A is off.
                Case "DEF"
                    If PwrRlyOutputOn = True Then
                        mOutputs(pwrRelayOut).Duty = 0
                        mOutputs(pwrRelayOut).OverrideOutput()
                    Else
                        mOutputs(pwrRelayOut).ReleaseOutput()
                    End If

            End Select
        End If

    End Sub


    ''' <summary>
    ''' Writes the whole configuration and the current phase number as indented UTF-8 XML, replacing
    ''' any existing file. The sections always appear in the same order: system info, outputs,
    ''' phases, then status.
    ''' </summary>
    Public Sub WriteSeqConfig(ByVal SeqCfgFile As String)
        ' Purpose: This generates an XML formatted
        '   output file containing the current information
        '   about the SequenceController.

        Dim writer As XmlTextWriter
        Dim idx As Integer
        Dim fol As Integer
        Dim folname As String

        ' For a new file, the folder is created first. The folder is the path up to and including
        ' its last backslash, so "C:\Seq\run.xml" gives "C:\Seq\".
        If Not System.IO.File.Exists(SeqCfgFile) Then
            folname = ""
            idx = InStr(SeqCfgFile, "\")
            fol = 0
            While idx > 0
                fol = idx
                idx = InStr(fol + 1, SeqCfgFile, "\")
            End While
            folname = Left(SeqCfgFile, fol)
            If folname <> "" Then System.IO.Directory.CreateDirectory(folname)
        End If

        ' If the file cannot be opened, the exception text is shown and the method returns with
        ' nothing written. No error reaches the caller.
        Try
            writer = New System.Xml.XmlTextWriter(SeqCfgFile, System.Text.Encoding.UTF8)
        Catch ex As Exception
            MsgBox(ex.ToString())
            Exit Sub
        End Try

        writer.Formatting = Formatting.Indented

        ' Write some XML code to hopefully make this
        ' look a little more like an actual XML file.

        writer.WriteStartDocument()
        ' The root element wraps all four sections.
        writer.WriteStartElement("SEQUENCE_CONTROLLER_CONFIG")

        WriteSysCfg(writer)             ' system information section
        WriteOutputList(writer)         ' devices output control
        WritePhaseList(writer)          ' system phase information
        WriteCurrPhase(writer)          ' current system phase

        writer.WriteEndElement()
        writer.WriteEndDocument()
        ' Close flushes the output and releases the file. An exception in any section writer would
        ' skip it.
        writer.Close()
    End Sub

    ''' <summary>
    ''' Every setting is stored as an empty item element carrying key and value attributes, rather
    ''' than as element text.
    ''' </summary>
    Private Sub AddXMLItem(ByVal writer As XmlTextWriter, _
                            ByVal key As String, _
                            ByVal value As String)
        writer.WriteStartElement("item")
        writer.WriteAttributeString("key", key)
        writer.WriteAttributeString("value", value)
        writer.WriteEndElement()
    End Sub

    Private Sub WriteSysCfg(ByVal writer As XmlTextWriter)
        ' Purpose: This write out controller system
        '   configuration information to the file.

        writer.WriteStartElement("SYSCONFIG")
        writer.WriteComment("Sequence controller generated configuration file.")
        ' The date text follows the current culture's format for Now.
        AddXMLItem(writer, "date", CType(Now, String))
        AddXMLItem(writer, "version", "1.00")
        writer.WriteEndElement()
    End Sub

    Private Sub WriteOutputList(ByVal writer As XmlTextWriter)
        Dim NumDevices As Integer
        Dim N As Integer

        ' The count comes from the live table, so it always matches the number of Output elements
        ' written below.
        NumDevices = UBound(mOutputs) + 1

        writer.WriteStartElement("OUTPUTLIST")
        writer.WriteComment("List Output devices used by the sequence controller")
        writer.WriteComment("Number of outputs must be first")
        AddXMLItem(writer, "NumOutputs", CType(NumDevices, String))

        ' For number of device listed, call the function to
        ' write the device information.

        For N = 0 To NumDevices - 1
            WriteOutputDevice(writer, N)
        Next

        writer.WriteEndElement()
    End Sub

    Private Sub WriteOutputDevice(ByVal writer As XmlTextWriter, _
                                  ByVal I As Integer)
        ' Purpose: This write out the output device info for
        '   each of the devices defined with the system

        Dim Out As clsOutputCtrl

        Out = mOutputs(I)
        ' Element names count from one, matching the Output indexer, so the third device is
        ' written as Output3.
        writer.WriteStartElement("Output" + CType(I + 1, String))
        AddXMLItem(writer, "OutName", Out.Name)
        AddXMLItem(writer, "Module", CType(Out.OutMod, String))
        AddXMLItem(writer, "Device", CType(Out.OutDev, String))
        AddXMLItem(writer, "CtrlLp", CType(Out.CtrlLoop, String))
        AddXMLItem(writer, "CtrlSP", CType(Out.CtrlSP, String))
        AddXMLItem(writer, "Period", CType(Out.Period, String))
        writer.WriteEndElement()
    End Sub

    Private Sub WritePhaseList(ByVal writer As XmlTextWriter)
        Dim NumPhases As Integer
        Dim N As Integer

        ' Phases are likewise written as Phase1 through PhaseN, following table order.
        NumPhases = UBound(mPhases) + 1

        writer.WriteStartElement("PHASELIST")
        writer.WriteComment("List each phase defined for the sequence controller")
        writer.WriteComment("Number of phase must be first")
        AddXMLItem(writer, "NumPhases", CType(NumPhases, String))

        ' For number of phases listed, call the function to
        ' write the phase information.

        For N = 0 To NumPhases - 1
            WritePhaseInfo(writer, N)
        Next

        writer.WriteEndElement()
    End Sub

    Private Sub WritePhaseInfo(ByVal writer As XmlTextWriter, _
                               ByVal I As Integer)
        ' Purpose: This write out each of the data for each
        '   of the phases defined with the system

        Dim Phase As clsPhase

        Phase = mPhases(I)
        writer.WriteStartElement("Phase" + CType(I + 1, String))
        AddXMLItem(writer, "PhaseName", Phase.Name)
        AddXMLItem(writer, "PhaseTime", CType(Phase.PhaseTime, String))
        AddXMLItem(writer, "TriggerLoop", CType(Phase.TrigLoop, String))
        AddXMLItem(writer, "TriggerValue", CType(Phase.TrigValue, String))
        AddXMLItem(writer, "TriggerMode", Phase.TrigMode)
        AddXMLItem(writer, "NextPhase", CType(Phase.NextPhase, String))
        AddXMLItem(writer, "AbortPhase", CType(Phase.AbortPhase, String))
        ' Each phase's output pattern is nested inside its own element.
        WriteOutputPattern(writer, Phase)
        writer.WriteEndElement()
    End Sub

    Private Sub WriteOutputPattern(ByVal writer As XmlTextWriter, _
                                   ByVal ph As clsPhase)
        ' Purpose: This will write out the phase output
        '   pattern for the phase being written.
        writer.WriteStartElement("OutputPattern")
        Dim d As Integer
        ' The pattern length follows the current output count, not anything stored in the phase.
        ' Each phase must therefore hold an entry for every device, which AddOutputs maintains.
        For d = 1 To UBound(mOutputs) + 1
            AddXMLItem(writer, "OutMode" & CStr(d), ph.OutMode(d))
            AddXMLItem(writer, "OutPct" & CStr(d), CType(ph.OutPct(d), String))
        Next
        writer.WriteEndElement()
    End Sub

    Private Sub WriteCurrPhase(ByVal writer As XmlTextWriter)
        ' Purpose: This will store the current phase number.
        writer.WriteStartElement("STATUS")
        writer.WriteComment("Storage for current phase number.")
        ' Because this section is written on every phase change, Start and Abort, the file records
        ' the phase most recently entered.
        AddXMLItem(writer, "CurrentPhase", CType(mPhaseNum, String))
        writer.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Linear search using exact, case-sensitive comparison. The first phase with the name wins,
    ''' and Nothing means no match.
    ''' </summary>
    Public Function GetPhaseByName(ByVal Name As String) As clsPhase
        Dim i As Integer
        Dim pFound As clsPhase = Nothing
        For i = 0 To UBound(mPhases)
            If mPhases(i).Name = Name Then
                pFound = mPhases(i)
                Exit For
            End If
        Next
        Return pFound
    End Function


    ''' <summary>
    ''' The same first-match, case-sensitive search over the outputs, returning Nothing when none
    ''' matches.
    ''' </summary>
    Public Function GetOutDevByName(ByVal Name As String) As clsOutputCtrl
        Dim i As Integer
        Dim oFound As clsOutputCtrl = Nothing
        For i = 0 To UBound(mOutputs)
            If mOutputs(i).Name = Name Then
                oFound = mOutputs(i)
                Exit For
            End If
        Next
        Return oFound
    End Function

    Public Sub CancelMaintMode()
        For i As Integer = 0 To UBound(mOutputs)
            mOutputs(i).MaintMode = 0
        Next
    End Sub

    ''' <summary>
    ''' Returns True as soon as any output has a MaintMode above 0.
    ''' </summary>
    Public Function IsMaintMode() As Boolean
        For i As Integer = 0 To UBound(mOutputs)
            If mOutputs(i).MaintMode > 0 Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Grows the output table to LastDevNum devices and never shrinks it. New devices are default
    ''' objects, and every phase is extended so that its OutMode and OutPct lists keep one entry per
    ''' device. A value at or below the current count does nothing.
    ''' </summary>
    Public Sub AddOutputs(ByVal LastDevNum As Integer)
        Dim prevCount As Integer = UBound(mOutputs) + 1
        If LastDevNum > prevCount Then
            ReDim Preserve mOutputs(LastDevNum - 1)
            For i As Integer = prevCount To LastDevNum - 1
                mOutputs(i) = New clsOutputCtrl
                mOutputs(i).Ctrlr = mCtrlrObj
            Next
            For ph As Integer = 0 To UBound(mPhases)
                mPhases(ph).AddOutputs(LastDevNum)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Grows the phase table to LastPhaseNum phases, sizing each new phase for the current number
    ''' of outputs. Values at or below the current count are ignored.
    ''' </summary>
    Public Sub AddPhases(ByVal LastPhaseNum As Integer)
        Dim prevCount As Integer = UBound(mPhases) + 1
        If LastPhaseNum > prevCount Then
            ReDim Preserve mPhases(LastPhaseNum - 1)
            For i As Integer = prevCount To LastPhaseNum - 1
                mPhases(i) = New clsPhase(UBound(mOutputs) + 1)
            Next
        End If
    End Sub

    Public ReadOnly Property GetNumOutputs() As Integer
        Get
            ' UBound gives the highest index, so adding one yields the device count.
            Return UBound(mOutputs) + 1
        End Get
    End Property

    Public ReadOnly Property GetNumPhases() As Integer
        Get
            Return UBound(mPhases) + 1
        End Get
    End Property

End Class
