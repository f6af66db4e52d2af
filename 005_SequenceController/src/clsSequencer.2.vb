Option Explicit On 

Imports B310CTRL
Imports System.IO
Imports System.Text
Imports System.Xml

''' <summary>
''' This is the detailed information for the Sequencer Controller
''' </summary>
''' <remarks>
''' There is only one class fof this type and that is 
''' where all the action of the controller is.
''' </remarks>

Public Class clsSequencer


    ''' <summary>
    ''' This is a 1-based index into mPhases, with phase 1 the one Start moves on from. A value of 0
    ''' or one past the count makes the tick methods do nothing.
    ''' </summary>
    Private mPhaseNum As Integer = 1
    Private mPhaseTimer As Integer = 0
    Private mCtrlrObj As clsB310Controller
    Private mPhases() As clsPhase
    Private mOutputs() As clsOutputCtrl
    Private mInitDelay As Integer = 20
    Private mSeqFile As String


    ''' <summary>
    ''' Construct this as a controllable device
    ''' </summary>
    ''' <param name="CtrlrObj">Pointer to the reference to the controller object
    ''' so that this object can refer to loop information and so forth.</param>

    Public Sub New(ByVal CtrlrObj As clsB310Controller, ByVal SeqCfgFile As String)

        mCtrlrObj = CtrlrObj
        Me.ReadSeqConfig(SeqCfgFile)
        ' ReadSeqConfig leaving either array Nothing means the file defined no sequence. The user
        ' is told and construction fails with ApplicationException.
        If mOutputs Is Nothing Or mPhases Is Nothing Then
            MsgBox("The file " & SeqCfgFile & " does not contain valid sequence controller definiton information.", MsgBoxStyle.OkOnly, "Sequence Controller Configuration Utility")
            Throw New ApplicationException("Invalid sequence configuration file.")
        End If


        ' Finish up the configuration read from the file
        Dim I As Integer
        For I = 0 To UBound(mOutputs)
            mOutputs(I).Ctrlr = mCtrlrObj
        Next


    End Sub

    ''' <summary>
    ''' Determine the minimum abort phase to set the controller to for a start.
    ''' </summary>
    ''' <remarks>This makes sure that the controller starts at the beginning of the 
    ''' powerup phase.  THis is usually set to a shorter time to simulate a pre-start
    ''' condition (after a hot power down)</remarks>

    Public Sub PwrUpStart()

        Dim I As Integer
        Dim MinAbort As Integer
        ' MinAbort starts at the phase count, the highest 1-based phase number, and that is the
        ' result when no examined phase has a lower AbortPhase. Only phases 2 to count-1 are
        ' examined. Example: with 5 phases, phases 2, 3 and 4 are examined and the default is 5.
        ' With fewer than 3 phases the loop does not run and the result is the last phase.
        MinAbort = UBound(mPhases) + 1
        For I = 1 To UBound(mPhases) - 1
            If mPhases(I).AbortPhase < MinAbort Then
                MinAbort = mPhases(I).AbortPhase
            End If
        Next

        mPhaseNum = MinAbort

    End Sub


    ''' <summary>
    ''' Construct this as a controllable device
    ''' </summary>
    ''' <param name="NumPhases">Integer value of the number of separate phases
    ''' that will be defined in the sequence.  This is the maximum value.</param>
    ''' <param name="NumDevices">Integer value of the devices that will be 
    ''' controlled.</param>

    Public Sub New(ByVal NumPhases As Integer, ByVal NumDevices As Integer)

        ' Initialize sub objects for that the controller will have
        Dim I, J As Integer
        ' NumDevices or NumPhases of 0 gives an empty array with UBound -1. This constructor
        ' leaves mCtrlrObj Nothing, so SetPhaseOutputs takes no module mutexes, CTRL outputs are
        ' driven to 0, and loop-based triggers on a valid loop never fire.
        ReDim mOutputs(NumDevices - 1)
        For I = 0 To NumDevices - 1
            mOutputs(I) = New clsOutputCtrl
        Next

        ' Initialize sub objects for that the controller will have
        ReDim mPhases(NumPhases - 1)
        For J = 0 To NumPhases - 1
            mPhases(J) = New clsPhase(NumDevices)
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
    ''' Replicate the array so it represents just one index
    ''' </summary>


    Default Public ReadOnly Property Output(ByVal Index As Integer) As clsOutputCtrl
        Get
            ' The public index is 1-based. Values of 0, negative values and values past the count
            ' return Nothing rather than throwing.
            If Index < 1 Then
                Return Nothing                      ' No control 0 or negative
            ElseIf Index > UBound(mOutputs) + 1 Then
                Return Nothing                      ' Greater than last item
            Else
                Return mOutputs(Index - 1)          ' Convert from 1 base to 0 base
            End If
        End Get
    End Property

    ''' <summary>
    ''' Replicate the array so it represents just one index
    ''' </summary>


    Public ReadOnly Property Phase(ByVal Index As Integer) As clsPhase
        Get
            If Index < 1 Then
                Return Nothing                      ' No control 0 or negative
            ElseIf Index > UBound(mPhases) + 1 Then
                Return Nothing                      ' Greater than last item
            Else
                Return mPhases(Index - 1)          ' Convert from 1 base to 0 base
            End If
        End Get
    End Property

    ''' <summary>
    ''' Re initialize the arrays based on new configuration data
    ''' </summary>

    Public Sub ReConfig(ByVal SeqCfgFile As String)
        ' First reset all the sub-objects of the
        ' Out put controls and sequence arrays.
        ' This releases all references to GPIBDevice so
        ' the associated controller can be reset

        Dim I, J As Integer

        ' Release all resources
        If Not (mOutputs Is Nothing) Then
            ' Each output is released before its reference is dropped.
            For I = 0 To UBound(mOutputs)
                mOutputs(I).ReleaseOutput()
                mOutputs(I) = Nothing
            Next
            mOutputs = Nothing
        End If

        If Not (mPhases Is Nothing) Then
            For J = 0 To UBound(mPhases)
                mPhases(J) = Nothing
            Next
            mPhases = Nothing
        End If

        ' mPhaseNum, mPhaseTimer and mInitDelay are left unchanged by the reload.
        Me.ReadSeqConfig(SeqCfgFile)
        If Not (mOutputs Is Nothing) Then
            For I = 0 To UBound(mOutputs)
                mOutputs(I).Ctrlr = mCtrlrObj
            Next
        End If

    End Sub
    ''' <summary>
    ''' Start the controller, you must be running to 
    ''' run any phases.  This starts the first phase
    ''' from the terminating point of the initiialization phase.
    ''' </summary>


    Public Sub Start()

        ' Start has an effect only in phase 1; from any other phase it does nothing. It moves to
        ' phase 1's NextPhase with the timer restarted. The initial delay in TickNSecond still
        ' applies.
        If mPhaseNum = 1 Then
            mPhaseNum = mPhases(0).NextPhase
            mPhaseTimer = 0
            If mSeqFile <> "" Then
                ' This stores the last state in case the 
                ' application fails or it runs out of power
                Me.WriteSeqConfig(mSeqFile)

            End If

        End If

    End Sub


    ''' <summary>
    '''  Abort the controller.  This immediately sets the controller
    '''  to start the phases at the abort point for the current phase.
    ''' </summary>
    ''' <remarks>The abort goes to a specific phase defined for
    ''' each phase. </remarks>

    Public Sub Abort()

        ' mPhaseNum must be a valid 1-based phase number here. The abort target is taken from the
        ' current phase without a range check.
        mPhaseNum = mPhases(mPhaseNum - 1).AbortPhase
        If mSeqFile <> "" Then
            ' This stores the last state in case the 
            ' application fails or it runs out of power
            Me.WriteSeqConfig(mSeqFile)

        End If

    End Sub
    ''' <summary>
    ''' Update the timer so the phase can transition if it needs to.
    ''' </summary>
    ''' <param name="Increment">Usually this is 1, but it could be a larger value
    ''' if the number of seconds that have passed is non-contiguous.</param>
    ''' <remarks>
    ''' If the controller is in its initializatoin phase, the timer has no effect.
    ''' There are two beginning conditions.  If the run button is pressed this starts the
    ''' sequencer, but if a second or sdo passed between the two the timers won't be in
    ''' sync (the phase timer will be running and the tick count is based on the initiallizaiton.
    ''' tick count.  Having the methods TickxxSecond on both the phase and the
    ''' sequences means that it keeps track of the time it was entered and
    ''' and adds the increment rather than just incrementing by 1.
    ''' </remarks>

    Public Sub TickNSecond(ByVal Increment As Integer)

        ' This adds the increment rather than automatically
        ' incrementing by an increment of 1 so it can
        ' be programmed in seconds, minutes (or multiples thereof)
        ' or in hours.  It just sets the base tick timer.

        If mInitDelay > 0 Then
            ' The first calls only count down this delay, 20 by default. No phase timing or output
            ' change happens until the delay reaches 0 or below. The part of an Increment that
            ' overshoots the delay is not added to the phase timer. Example: a delay of 1 and an
            ' Increment of 5 leave -4, and this tick is still consumed.
            mInitDelay = mInitDelay - Increment
            Exit Sub
        End If

        mPhaseTimer = mPhaseTimer + Increment

        ' Triggers are checked before outputs are set, so the outputs written on this tick belong
        ' to the phase just entered, with its timer already reset to 0.
        Me.CheckPhaseTrigger()
        Me.SetPhaseOutputs()

    End Sub
    ''' <summary>
    ''' Checks for the phase timeout.
    ''' </summary>
    ''' <remarks>Based on both time and loop control values.</remarks>
    Private Sub CheckPhaseTrigger()
        ' Calculate the phase .
        ' This checks all conditions for triggering a change for the current
        ' phase to another one based upon the conditions defined in the current phase.
        ' Several conditions can cause phase transition to occur (see the phase class specification.)

        Dim Lp As Integer
        Dim TriggerValue As Single
        Dim Trigger As String

        Dim PreviousPhase As Integer

        ' NextPhase is not range-checked here. An out-of-range value makes this method and
        ' SetPhaseOutputs return without action on later ticks. A NextPhase equal to the current
        ' phase counts as no change, so nothing is written.
        PreviousPhase = mPhaseNum
        If mPhaseNum <= 0 Then
            Exit Sub
        ElseIf mPhaseNum - 1 > UBound(mPhases) Then
            Exit Sub
        End If

        ' Look at the phasetime to see if a change must be made
        Trigger = UCase(mPhases(mPhaseNum - 1).TrigMode)
        ' Modes are matched case-insensitively, and the comparisons below are inclusive. A
        ' TrigLoop outside 0-31 advances at once. A missing controller object blocks the
        ' loop-based part of every trigger.
        Select Case Trigger
            Case "START"
                ' START never advances by itself: the timer is held at 0 on every tick. Only Start
                ' moves the sequence on, and only from phase 1.
                mPhaseTimer = 0

            Case "TIME"
                If mPhaseTimer >= CType(mPhases(mPhaseNum - 1).PhaseTime, Integer) Then
                    ' Assume all phases are valid.  Just time out and go to the next one.
                    ' There should be error checking to see that it determined.
                    mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                    mPhaseTimer = 0
                End If

            Case "CVG"
                ' Check a control value for the current value to exceed the 
                ' trigger count

                Lp = mPhases(mPhaseNum - 1).TrigLoop
                If Lp >= 0 And Lp < 32 Then
                    If Not (mCtrlrObj Is Nothing) Then
                        TriggerValue = mCtrlrObj.Loops(Lp).CurrValue
                        If TriggerValue >= CType(mPhases(mPhaseNum - 1).TrigValue, Single) Then
                            ' Assume all phases are valid.  Just time out and go to the next one.
                            ' There should be error checking to see that it determined.
                            mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                            mPhaseTimer = 0
                        End If
                    End If
                Else        ' For invalid loops just exit
                    mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                    mPhaseTimer = 0
                End If

            Case "CVL"
                ' Check a control value to be less than the 
                ' trigger count

                Lp = mPhases(mPhaseNum - 1).TrigLoop
                If Lp >= 0 And Lp < 32 Then
                    If Not (mCtrlrObj Is Nothing) Then
                        TriggerValue = mCtrlrObj.Loops(Lp).CurrValue
                        If TriggerValue <= CType(mPhases(mPhaseNum - 1).TrigValue, Single) Then
                            ' Assume all phases are valid.  Just time out and go to the next one.
                            ' There should be error checking to see that it determined.
                            mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                            mPhaseTimer = 0
                        End If
                    End If
                Else        ' For invalid loops just exit
                    mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                    mPhaseTimer = 0
                End If
            Case "ERRG"
                ' Currently assumes at most the error is (Meas setpoint - loop setpoint)
                Lp = mPhases(mPhaseNum - 1).TrigLoop
                If Lp >= 0 And Lp < 32 Then
                    If Not (mCtrlrObj Is Nothing) Then
                        ' The error is SetPoint minus the current value, so it is positive while
                        ' the measured value is below the setpoint. Example: SetPoint 100 and
                        ' CurrValue 92 give 8; a TrigValue of 5 triggers ERRG and not ERRL.
                        TriggerValue = mCtrlrObj.Loops(Lp).SetPoint - mCtrlrObj.Loops(Lp).CurrValue
                        If TriggerValue >= CType(mPhases(mPhaseNum - 1).TrigValue, Single) Then
                            ' Assume all phases are valid.  Just time out and go to the next one.
                            ' There should be error checking to see that it determined.
                            mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                            mPhaseTimer = 0
                        End If
                    End If
                Else        ' For invalid loops just exit
                    mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                    mPhaseTimer = 0
                End If
            Case "ERRL"
                ' Currently assumes at most the error is (Meas setpoint - loop setpoint)
                Lp = mPhases(mPhaseNum - 1).TrigLoop
                If Lp >= 0 And Lp < 32 Then
                    If Not (mCtrlrObj Is Nothing) Then
                        TriggerValue = mCtrlrObj.Loops(Lp).SetPoint - mCtrlrObj.Loops(Lp).CurrValue
                        If TriggerValue <= CType(mPhases(mPhaseNum - 1).TrigValue, Single) Then
                            ' Assume all phases are valid.  Just time out and go to the next one.
                            ' There should be error checking to see that it determined.
                            mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                            mPhaseTimer = 0
                        End If
                    End If
                Else        ' For invalid loops just exit
                    mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                    mPhaseTimer = 0
                End If

            ' In the OR modes an expired PhaseTime advances even when the controller object is
            ' missing. The loop test is only made before the time runs out.
            Case "T_OR_CVG"       ' Timeout or control value greater than
                If mPhaseTimer >= CType(mPhases(mPhaseNum - 1).PhaseTime, Integer) Then
                    ' Assume all phases are valid.  Just time out and go to the next one.
                    ' There should be error checking to see that it determined.
                    mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                    mPhaseTimer = 0
                Else
                    Lp = mPhases(mPhaseNum - 1).TrigLoop
                    If Lp >= 0 And Lp < 32 Then
                        If Not (mCtrlrObj Is Nothing) Then
                            TriggerValue = mCtrlrObj.Loops(Lp).CurrValue
                            If TriggerValue >= CType(mPhases(mPhaseNum - 1).TrigValue, Single) Then
                                ' Assume all phases are valid.  Just time out and go to the next one.
                                ' There should be error checking to see that it determined.
                                mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                                mPhaseTimer = 0
                            End If
                        End If
                    Else        ' For invalid loops just exit
                        mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                        mPhaseTimer = 0
                    End If
                End If

            Case "T_OR_CVL"     ' Timeout or control value less than
                If mPhaseTimer >= CType(mPhases(mPhaseNum - 1).PhaseTime, Integer) Then
                    ' Assume all phases are valid.  Just time out and go to the next one.
                    ' There should be error checking to see that it determined.
                    mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                    mPhaseTimer = 0
                Else
                    Lp = mPhases(mPhaseNum - 1).TrigLoop
                    If Lp >= 0 And Lp < 32 Then
                        If Not (mCtrlrObj Is Nothing) Then
                            TriggerValue = mCtrlrObj.Loops(Lp).CurrValue
                            If TriggerValue <= CType(mPhases(mPhaseNum - 1).TrigValue, Single) Then
                                ' Assume all phases are valid.  Just time out and go to the next one.
                                ' There should be error checking to see that it determined.
                                mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                                mPhaseTimer = 0
                            End If
                        End If
                    Else        ' For invalid loops just exit
                        mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                        mPhaseTimer = 0
                    End If
                End If

            Case "T_AND_CVG"       ' Timeout and control value greater than
                ' In the AND modes the time check gates everything, including the advance for an
                ' invalid TrigLoop. With an invalid loop the phase advances once PhaseTime has
                ' elapsed.
                If mPhaseTimer < CType(mPhases(mPhaseNum - 1).PhaseTime, Integer) Then
                    Exit Sub                            ' Time has not expired - no transition
                End If
                Lp = mPhases(mPhaseNum - 1).TrigLoop
                If Lp >= 0 And Lp < 32 Then
                    If Not (mCtrlrObj Is Nothing) Then
                        TriggerValue = mCtrlrObj.Loops(Lp).CurrValue
                        If TriggerValue >= CType(mPhases(mPhaseNum - 1).TrigValue, Single) Then
                            ' Assume all phases are valid.  Just time out and go to the next one.
                            ' There should be error checking to see that it determined.
                            mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                            mPhaseTimer = 0
                        End If
                    End If
                Else        ' For invalid loops just exit
                    mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                    mPhaseTimer = 0
                End If

            Case "T_AND_CVL"       ' Timeout and control value less than
                If mPhaseTimer < CType(mPhases(mPhaseNum - 1).PhaseTime, Integer) Then
                    Exit Sub                            ' Time has not expired - no transition
                End If
                Lp = mPhases(mPhaseNum - 1).TrigLoop
                If Lp >= 0 And Lp < 32 Then
                    If Not (mCtrlrObj Is Nothing) Then
                        TriggerValue = mCtrlrObj.Loops(Lp).CurrValue
                        If TriggerValue <= CType(mPhases(mPhaseNum - 1).TrigValue, Single) Then
                            ' Assume all phases are valid.  Just time out and go to the next one.
                            ' There should be error checking to see that it determined.
                            mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                            mPhaseTimer = 0
                        End If
                    End If
                Else        ' For invalid loops just exit
                    mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                    mPhaseTimer = 0
                End If

            Case "T_OR_ERRL"     ' Timeout or error control value less than
                If mPhaseTimer >= CType(mPhases(mPhaseNum - 1).PhaseTime, Integer) Then
                    ' Assume all phases are valid.  Just time out and go to the next one.
                    ' There should be error checking to see that it determined.
                    mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                    mPhaseTimer = 0
                Else
                    Lp = mPhases(mPhaseNum - 1).TrigLoop
                    If Lp >= 0 And Lp < 32 Then
                        If Not (mCtrlrObj Is Nothing) Then
                            TriggerValue = mCtrlrObj.Loops(Lp).SetPoint - mCtrlrObj.Loops(Lp).CurrValue
                            If TriggerValue <= CType(mPhases(mPhaseNum - 1).TrigValue, Single) Then
                                ' Assume all phases are valid.  Just time out and go to the next one.
                                ' There should be error checking to see that it determined.
                                mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                                mPhaseTimer = 0
                            End If
                        End If
                    Else        ' For invalid loops just exit
                        mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                        mPhaseTimer = 0
                    End If
                End If

            Case "T_AND_ERRL"       ' Timeout and error control value less than
                If mPhaseTimer < CType(mPhases(mPhaseNum - 1).PhaseTime, Integer) Then
                    Exit Sub                            ' Time has not expired - no transition
                End If
                Lp = mPhases(mPhaseNum - 1).TrigLoop
                If Lp >= 0 And Lp < 32 Then
                    If Not (mCtrlrObj Is Nothing) Then
                        TriggerValue = mCtrlrObj.Loops(Lp).SetPoint - mCtrlrObj.Loops(Lp).CurrValue
                        If TriggerValue <= CType(mPhases(mPhaseNum - 1).TrigValue, Single) Then
                            ' Assume all phases are valid.  Just time out and go to the next one.
                            ' There should be error checking to see that it determined.
                            mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                            mPhaseTimer = 0
                        End If
                    End If
                Else        ' For invalid loops just exit
                    mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                    mPhaseTimer = 0
                End If

            Case "T_OR_ERRG"     ' Timeout or error control value greater than
                If mPhaseTimer >= CType(mPhases(mPhaseNum - 1).PhaseTime, Integer) Then
                    ' Assume all phases are valid.  Just time out and go to the next one.
                    ' There should be error checking to see that it determined.
                    mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                    mPhaseTimer = 0
                Else
                    Lp = mPhases(mPhaseNum - 1).TrigLoop
                    If Lp >= 0 And Lp < 32 Then
                        If Not (mCtrlrObj Is Nothing) Then
                            TriggerValue = mCtrlrObj.Loops(Lp).SetPoint - mCtrlrObj.Loops(Lp).CurrValue
                            If TriggerValue >= CType(mPhases(mPhaseNum - 1).TrigValue, Single) Then
                                ' Assume all phases are valid.  Just time out and go to the next one.
                                ' There should be error checking to see that it determined.
                                mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                                mPhaseTimer = 0
                            End If
                        End If
                    Else        ' For invalid loops just exit
                        mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                        mPhaseTimer = 0
                    End If
                End If

            Case "T_AND_ERRG"       ' Timeout and error control value greater than
                If mPhaseTimer < CType(mPhases(mPhaseNum - 1).PhaseTime, Integer) Then
                    Exit Sub                            ' Time has not expired - no transition
                End If
                Lp = mPhases(mPhaseNum - 1).TrigLoop
                If Lp >= 0 And Lp < 32 Then
                    If Not (mCtrlrObj Is Nothing) Then
                        TriggerValue = mCtrlrObj.Loops(Lp).SetPoint - mCtrlrObj.Loops(Lp).CurrValue
                        If TriggerValue >= CType(mPhases(mPhaseNum - 1).TrigValue, Single) Then
                            ' Assume all phases are valid.  Just time out and go to the next one.
                            ' There should be error checking to see that it determined.
                            mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                            mPhaseTimer = 0
                        End If
                    End If
                Else        ' For invalid loops just exit
                    mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                    mPhaseTimer = 0
                End If

            ' Any mode not listed, including an empty TrigMode, advances to NextPhase on the first
            ' tick.
            Case Else
                mPhaseNum = mPhases(mPhaseNum - 1).NextPhase
                mPhaseTimer = 0
        End Select

        ' If the phase changes then write the configuration file
        If mPhaseNum <> PreviousPhase Then
            ' The new phase number is saved on each transition, so the STATUS section follows the
            ' sequence. Nothing is written while mSeqFile is empty.
            If mSeqFile <> "" Then
                Me.WriteSeqConfig(mSeqFile)
            End If
        End If


    End Sub
    ''' <summary>
    ''' Set all the states for the present state
    ''' </summary>
    ''' <remarks>
    ''' Only perform this if the controller is automatic mode.
    ''' </remarks>

    Private Sub SetPhaseOutputs()

        Dim RelayDevNum As Integer = -1
        Dim RelayDevActive As Boolean = False

        If mPhaseNum <= 0 Then
            Exit Sub
        ElseIf mPhaseNum - 1 > UBound(mPhases) Then
            Exit Sub
        End If

        Dim Lp As Integer
        Dim CtrlLp As Integer
        Dim StageB As Integer
        Dim StageA As Integer

        Dim MaxON As Integer            ' Maxons in the duration
        Dim State As String
        Dim OutDuty As Single

        If Not (mCtrlrObj Is Nothing) Then
            ' All eight hardware module mutexes are taken before any output changes, which is why
            ' the NoMutex override calls are used below. The range checks above return before any
            ' mutex is taken.
            For Lp = 0 To 7
                mCtrlrObj.HdwModules(Lp).WaitForMutex()
            Next
        End If

        Try
        For Lp = 0 To UBound(mOutputs)
            State = mOutputs(Lp).Name

            ' This lets the "Relay" be handled last.  If off, doesn't matter,
            ' if on (update status later), it will kill any "on" commands
            ' for the actual device.
            If UCase(State) = "TY-5H" Then
                ' The relay output is only recorded here and handled after the loop, once
                ' RelayDevActive reflects every FY-23A output for this tick. If several outputs
                ' carry this name, only the last one is handled.
                RelayDevNum = Lp
            Else
                ' Determine the desired state of the 
                State = UCase(mPhases(mPhaseNum - 1).OutMode(Lp + 1))

                ' For those devices that are supposed to change the state, do it
                OutDuty = mPhases(mPhaseNum - 1).OutPct(Lp + 1)
                Select Case State
                    Case "OFF"
                        mOutputs(Lp).Duty() = 0                    ' Off
                        mOutputs(Lp).OverrideOutputNoMutex()

                    Case "ON"
                        ' Duty is a share of Period. Example: Period 1000 with OutPct 25 gives
                        ' 250. The result is rounded to a whole number.
                        mOutputs(Lp).Duty() = CType(mOutputs(Lp).Period * OutDuty / 100, Integer)
                        mOutputs(Lp).OverrideOutputNoMutex()

                        ' If it is the valve driver outputs make sure you set a flag
                        ' so that the relay doesn't get shut off.
                        If UCase(mOutputs(Lp).Name) = "FY-23A" Then
                            ' Marking an FY-23A output as on makes the relay pass below hold the
                            ' relay's duty at 0.
                            RelayDevActive = True
                        End If

                    ' STGA drives the output at twice the commanded percentage for half of each
                    ' cycle, so the average matches OutPct unless the cap applies. Example: Period
                    ' 2000 and OutPct 30 give MaxON 1200; OutPct 60 would give 2400, which is
                    ' capped to 2000.
                    Case "STGA" ' For staging reactor fill stage
                        ' Starts with commanded duty
                        MaxON = CType(mOutputs(Lp).Period * OutDuty * 2 / 100, Integer)

                        ' If maxon is greater than the current period, set it to the
                        If MaxON > mOutputs(Lp).Period() Then
                            MaxON = mOutputs(Lp).Period()
                        End If
                        StageB = mOutputs(Lp).Period \ 1000


                        ' Staging alternates in blocks of StageB ticks of phase time. Example:
                        ' Period 5000 gives StageB 5, so 2 * StageB is 10 and the output is on for
                        ' timer values 0-4, 10-14 and so on, and off for 5-9, 15-19. Period must
                        ' be at least 1000; below that StageB is 0 and Mod by zero throws.
                        If mPhaseTimer Mod (2 * StageB) < StageB Then
                            mOutputs(Lp).Duty() = MaxON
                            ' If it is the valve driver outputs make sure you set a flag
                            ' so that the relay doesn't get shut off.
                            If UCase(mOutputs(Lp).Name) = "FY-23A" Then
                                RelayDevActive = True
                            End If
                        Else
                            mOutputs(Lp).Duty() = 0
                        End If
                        mOutputs(Lp).OverrideOutputNoMutex()

                    Case "STGB" ' For staging reactor fill stage
                        ' Starts with commanded duty
                        MaxON = CType(mOutputs(Lp).Period * OutDuty * 2 / 100, Integer)

                        ' If maxon is greater than the current period, set it to the
                        If MaxON > mOutputs(Lp).Period() Then
                            MaxON = mOutputs(Lp).Period()
                        End If
                        StageA = mOutputs(Lp).Period \ 1000

                        ' STGB is on in the half where STGA is off, so an STGA and an STGB output
                        ' with the same Period alternate. Example: Period 5000 is on for timer
                        ' values 5-9, 15-19.
                        If mPhaseTimer Mod (2 * StageA) >= StageA Then
                            mOutputs(Lp).Duty() = MaxON
                            ' If it is the valve driver outputs make sure you set a flag
                            ' so that the relay doesn't get shut off.
                            If UCase(mOutputs(Lp).Name) = "FY-23A" Then
                                RelayDevActive = True
                            End If
                        Else
                            mOutputs(Lp).Duty() = 0
                        End If
                        mOutputs(Lp).OverrideOutputNoMutex()

                    Case "CTRL" ' Valve control - but this allows us to set one of the output devices
                        ' to be enabled when the control value is lower than the set points
                        ' and off when it is higher.
                        CtrlLp = mOutputs(Lp).CtrlLoop      ' Get the actual control loop
                        If CtrlLp < 0 Or CtrlLp >= 32 Then
                            mOutputs(Lp).Duty = 0
                        ElseIf mCtrlrObj Is Nothing Then
                            ' The output is off if the control loop is not measured.
                            mOutputs(Lp).Duty = 0
                        Else
                            ' The test is strictly greater: the output turns on only while the
                            ' loop value is below CtrlSP, and it is off when the two are equal. An
                            ' invalid CtrlLoop or a missing controller forces it off.
                            If mOutputs(Lp).CtrlSP > mCtrlrObj.Loops(CtrlLp).CurrValue Then
                                ' Turn on
                                mOutputs(Lp).Duty = CType(mOutputs(Lp).Period * OutDuty / 100, Integer)
                                If UCase(mOutputs(Lp).Name) = "FY-23A" Then
                                    RelayDevActive = True
                                End If
                            Else
                                mOutputs(Lp).Duty = 0
                            End If
                        End If
                        mOutputs(Lp).OverrideOutputNoMutex()

                    ' DEF hands the output back from override rather than setting a duty. Modes
                    ' not listed here leave the output untouched for this tick.
                    Case "DEF"
                        ' Leave device alone
                        mOutputs(Lp).ReleaseOutput()

                End Select
            End If

        Next


        ' If the main power relay is active, then set the relay here
        ' if it is just ON, make sure the pid drives are 0 and only
        ' override the state to 100% when the pid command is > 0
        If RelayDevNum >= 0 Then
            ' The relay uses its own entry in the phase pattern. Only OFF, ON, CTRL and DEF act on
            ' it; any other mode leaves it as it was.
            State = UCase(mPhases(mPhaseNum - 1).OutMode(RelayDevNum + 1))
            OutDuty = mPhases(mPhaseNum - 1).OutPct(RelayDevNum + 1)
            Select Case State
                Case "OFF"
                    mOutputs(RelayDevNum).Duty() = 0                    ' Off
                    mOutputs(RelayDevNum).OverrideOutputNoMutex()

                Case "ON"       ' The default states for the FY-23 drive should be 0.
                    ' Make sure the fy-23 drive is active and is not off.
                    If RelayDevActive Then
                        ' While any FY-23A output was driven on this tick, the relay is held at 0
                        ' duty. Otherwise it gets its commanded percentage.
                        mOutputs(RelayDevNum).Duty() = 0
                    Else
                        mOutputs(RelayDevNum).Duty() = CType(mOutputs(RelayDevNum).Period * OutDuty / 100, Integer)
                    End If

                    mOutputs(RelayDevNum).OverrideOutputNoMutex()

                Case "CTRL" ' Valve control then set the relay if the SP is greater than the CV
                    ' and the FY-23A is off.  If not let the FY-23 drive the output
                    ' but shut it off when the control drives greater than the SP.

                    CtrlLp = mOutputs(RelayDevNum).CtrlLoop      ' Get the actual control loop
                    If CtrlLp < 0 Or CtrlLp >= 32 Then
                        mOutputs(RelayDevNum).Duty = 0
                    ElseIf mCtrlrObj Is Nothing Then
                        ' The output is off if the control loop is not measured.
                        mOutputs(RelayDevNum).Duty = 0
                    Else
                        If mOutputs(RelayDevNum).CtrlSP > mCtrlrObj.Loops(CtrlLp).CurrValue Then
                            ' Turn on
                            If RelayDevActive Then
                                ' Same hold as in ON: below the setpoint the relay only turns on
                                ' when no FY-23A output is active.
                                mOutputs(RelayDevNum).Duty() = 0
                            Else
                                mOutputs(RelayDevNum).Duty() = CType(mOutputs(RelayDevNum).Period * OutDuty / 100, Integer)
                            End If
                        Else
                            mOutputs(RelayDevNum).Duty = 0
                        End If
                    End If

                    mOutputs(RelayDevNum).OverrideOutputNoMutex()

                Case "DEF"
                    ' Leave device alone unless it is active.
                    If RelayDevActive Then
                        ' In DEF the relay is handed back to its own control only when no FY-23A
                        ' output is active. Otherwise it is forced to 0.
                        mOutputs(RelayDevNum).Duty() = 0            ' If FY-23A release it, is active, set to minimum
                        mOutputs(RelayDevNum).OverrideOutputNoMutex()
                    Else
                        mOutputs(RelayDevNum).ReleaseOutput()
                    End If

            End Select
        End If

        Finally
        ' Release the mutual exclusion for accessing the module and hardware devices
        If Not (mCtrlrObj Is Nothing) Then
            ' This must mirror the acquisition loop above; it runs even when setting an output
            ' throws.
            For Lp = 0 To 7
                mCtrlrObj.HdwModules(Lp).ReleaseMutex()
            Next
        End If
        End Try


    End Sub

    ''' <summary>
    ''' These procedures are for setting the sequence data and the configuration data
    ''' </summary>

    Public Sub WriteSeqConfig(ByVal SeqCfgFile As String)

        Dim SeqDir As String
        Dim CharPos As Integer
        Dim PrevCharPos As Object

        If File.Exists(SeqCfgFile) = False Then
            SeqDir = ""  ' Run in the current path by default.

            ' The directory is everything up to and including the last backslash. Example:
            ' "C:\Data\seq.xml" has its last backslash at position 8, giving "C:\Data\". Directory
            ' creation only runs when the file does not exist yet.
            CharPos = InStr(SeqCfgFile, "\")
            PrevCharPos = 0
            Do While CharPos > 0
                PrevCharPos = CharPos
                CharPos = InStr(PrevCharPos + 1, SeqCfgFile, "\")
            Loop

            SeqDir = Left(SeqCfgFile, CType(PrevCharPos, Integer))
            If SeqDir <> "" Then Directory.CreateDirectory(SeqDir)
        End If

        Dim writer As XmlTextWriter
        Try
            ' If the writer cannot be created, the error is shown and nothing is written.
            writer = New XmlTextWriter(SeqCfgFile, Encoding.UTF8)
        Catch ex As Exception
            MsgBox(ex.ToString)
            Exit Sub
        End Try
        writer.Formatting = Formatting.Indented

        writer.WriteStartDocument()
        ' The section order is fixed: SYSCONFIG, OUTPUTLIST, PHASELIST, STATUS. Each list writes
        ' its count item before its elements.
        writer.WriteStartElement("SEQUENCE_CONTROLLER_CONFIG")

        ' Add the Devices in the order that they will be written.
        ' to make it easier to support different B310 controller offerings.
        WriteSysCfg(writer)
        WriteOutputList(writer)
        WritePhaseList(writer)
        WriteCurrPhase(writer)

        writer.WriteEndElement()
        writer.WriteEndDocument()

        writer.Close()      ' Write the configuration data to the file.	


    End Sub

    Private Sub AddXMLItem(ByVal writer As XmlTextWriter, ByVal key As String, ByVal value As String)

        ' This is a special method carried over to write the data values to the tag values
        ' so that it parallels the construction of the HashTable in the dictionary type files
        ' where is the file is broken down into a series of items and their values.
        ' For string values they are enclosed by symbols prohibited from being used in the 
        ' character strings (the strings inclosure cannnot appear in the strings but
        ' the XML format must have a value in it.  That shouldn't occur (there might be an
        ' ampersand instead but no straight quotes for example).

        writer.WriteStartElement("item")
        ' WriteAttributeString escapes markup characters such as quotes, ampersands and angle
        ' brackets in the value.
        writer.WriteAttributeString("key", key)
        writer.WriteAttributeString("value", value)

        writer.WriteEndElement()    ' Close of the item element

    End Sub

    Private Sub WriteSysCfg(ByVal writer As XmlTextWriter)
        ' WRite the system configuration data for the B310 controller
        writer.WriteStartElement("SYSCONFIG")
        writer.WriteComment("QUAVOVEX Sequence controller generated configuration file.")
        ' CStr(Now) follows the current culture's date format.
        AddXMLItem(writer, "date", CStr(Now))
        AddXMLItem(writer, "version", "1.00")
        writer.WriteEndElement()
    End Sub

    Private Sub WriteOutputList(ByVal writer As XmlTextWriter)
        ' Write the loop list to the XML file
        Dim I, J As Integer
        Dim NumOuts As Integer

        NumOuts = UBound(mOutputs) + 1

        writer.WriteStartElement("OUTPUTLIST")
        writer.WriteComment("List Output devices used by the sequence controller")
        writer.WriteComment("Number of outputs must be first")
        AddXMLItem(writer, "NumOutputs", CStr(NumOuts))
        For I = 0 To NumOuts - 1
            WriteOutputDevice(writer, I)
        Next
        writer.WriteEndElement()
    End Sub

    Private Sub WriteOutputDevice(ByVal writer As XmlTextWriter, ByVal I As Integer)
        With mOutputs(I)
            ' Element names run from Output1 up, 1-based like the Output property index.
            writer.WriteStartElement("Output" & CStr(I + 1))
            AddXMLItem(writer, "OutName", .Name)
            AddXMLItem(writer, "Module", CStr(.OutMod))
            AddXMLItem(writer, "Device", CStr(.OutDev))
            AddXMLItem(writer, "CtrlLp", CStr(.CtrlLoop))
            AddXMLItem(writer, "CtrlSP", CStr(.CtrlSP))
            AddXMLItem(writer, "Period", CStr(.Period))
            writer.WriteEndElement()
        End With
    End Sub

    Private Sub WritePhaseList(ByVal writer As XmlTextWriter)
        ' Write the control system settings to the XML file
        Dim I, J As Integer
        Dim NumPhases As Integer

        NumPhases = UBound(mPhases) + 1

        writer.WriteStartElement("PHASELIST")
        writer.WriteComment("List each phase defined for the sequence controller")
        writer.WriteComment("Number of phase must be first")
        AddXMLItem(writer, "NumPhases", CStr(NumPhases))
        For I = 0 To NumPhases - 1
            WritePhaseInfo(writer, I)
        Next
        writer.WriteEndElement()
    End Sub

    Private Sub WritePhaseInfo(ByVal writer As XmlTextWriter, ByVal I As Integer)

        With mPhases(I)
            writer.WriteStartElement("Phase" & CStr(I + 1))
            AddXMLItem(writer, "PhaseName", .Name)
            AddXMLItem(writer, "PhaseTime", CStr(.PhaseTime))
            AddXMLItem(writer, "TriggerLoop", CStr(.TrigLoop))
            AddXMLItem(writer, "TriggerValue", CStr(.TrigValue))
            AddXMLItem(writer, "TriggerMode", .TrigMode)
            AddXMLItem(writer, "NextPhase", CStr(.NextPhase))
            AddXMLItem(writer, "AbortPhase", CStr(.AbortPhase))

            WriteOutputPattern(writer, mPhases(I))

            writer.WriteEndElement()
        End With
    End Sub

    Private Sub WriteOutputPattern(ByVal writer As XmlTextWriter, ByVal ph As clsPhase)
        ' Write the control system settings to the XML file
        Dim I As Integer

        writer.WriteStartElement("OutputPattern")
        ' The pattern length follows the output count, not the phase's own arrays. Each phase
        ' needs OutMode and OutPct entries from 1 up to the output count, which AddOutputs keeps
        ' in step.
        For I = 1 To UBound(mOutputs) + 1
            AddXMLItem(writer, "OutMode" & CStr(I), ph.OutMode(I))
            AddXMLItem(writer, "OutPct" & CStr(I), CStr(ph.OutPct(I)))
        Next
        writer.WriteEndElement()
    End Sub

    Private Sub WriteCurrPhase(ByVal writer As XmlTextWriter)
        writer.WriteStartElement("STATUS")
        writer.WriteComment("Storage for current phase number.")
        ' The saved number is the 1-based phase index held in mPhaseNum.
        AddXMLItem(writer, "CurrentPhase", CStr(mPhaseNum))
        writer.WriteEndElement()
    End Sub

    Public Function GetPhaseByName(ByVal Name As String) As clsPhase

        Dim I As Integer
        Dim Ph As clsPhase = Nothing

        For I = 0 To UBound(mPhases)
            ' The first phase whose Name equals the argument is returned; no match gives Nothing.
            If mPhases(I).Name = Name Then
                Ph = mPhases(I)
                Exit For
            End If
        Next

        Return Ph
    End Function

    Public Function GetOutDevByName(ByVal Name As String) As clsOutputCtrl

        Dim I As Integer
        Dim Out As clsOutputCtrl = Nothing

        For I = 0 To UBound(mOutputs)
            If mOutputs(I).Name = Name Then
                Out = mOutputs(I)
                Exit For
            End If
        Next

        Return Out
    End Function

    ''' <summary>
    ''' Cancel all the maintenance modes on all the output devices.
    ''' </summary>
    ''' <remarks>This is used when exiting the sequence configuration utility</remarks>
    Public Sub CancelMaintMode()

        Dim I As Integer
        For I = 0 To UBound(mOutputs)
            mOutputs(I).MaintMode = 0
        Next

    End Sub

    ''' <summary>
    ''' Returns true if any of the devices are in any maint mode (must be cancelled)
    ''' </summary>
    ''' <returns>boolean value that is true if something is in maint mode and
    ''' should not be let go until that has been canceled.</returns>

    Public Function IsMaintMode() As Boolean

        Dim I As Integer
        For I = 0 To UBound(mOutputs)
            ' Any MaintMode above 0 counts; CancelMaintMode clears it by setting 0.
            If mOutputs(I).MaintMode > 0 Then
                Return True
            End If
        Next

        Return False        ' If we get here, everything is off.

    End Function
    ''' <summary>
    ''' This adds output devices to a configuration for the sequence controller
    ''' </summary>
    ''' <param name="LastDevNum">This is the last device number they want to 
    ''' offer for the sequence controller. Use this when configuring the 
    ''' sequencer in realtime.</param>
    ''' <remarks>
    ''' Note that this uses the same index as the GetOutputByName so I think adding new ones
    ''' just works.  They have to be vased (in V310.) on devices already defined within the
    ''' loop controller.  But at least in HP-VEE I think you can configure anything without
    ''' testing, so that kind of eliminates that requirement.</remarks>

    Public Sub AddOutputs(ByVal LastDevNum As Integer)

        Dim NumOuts As Integer
        Dim I, J As Integer

        ' The number of outputs available is/are this number
        NumOuts = UBound(mOutputs) + 1

        ' The last index we provide is this
        If LastDevNum > NumOuts Then            ' Need to remap array
            ' The array only grows; a LastDevNum at or below the current count changes nothing.
            ' ReDim Preserve keeps the existing outputs, and every phase is widened to the same
            ' count.
            ReDim Preserve mOutputs(LastDevNum - 1)

            ' Update array
            For I = NumOuts To LastDevNum - 1
                mOutputs(I) = New clsOutputCtrl
                mOutputs(I).Ctrlr = mCtrlrObj
            Next


            ' This allocates new phases with new arrays which
            ' saves a little time for the moment.  Probably shouldn't
            ' be done in realtime though because it can be done later
            ' once the configuration is saved.
            For J = 0 To UBound(mPhases)
                mPhases(J).AddOutputs(LastDevNum)
            Next

        End If


    End Sub

    Public Sub AddPhases(ByVal LastPhaseNum As Integer)

        Dim NumPhases As Integer
        Dim I As Integer

        ' The number of outputs available is/are this number
        NumPhases = UBound(mPhases) + 1

        ' The last index we provide is this
        If LastPhaseNum > NumPhases Then            ' Need to remap array
            ' The array only grows. New phases are sized to the current output count.
            ReDim Preserve mPhases(LastPhaseNum - 1)

            ' Update array
            For I = NumPhases To LastPhaseNum - 1
                mPhases(I) = New clsPhase(UBound(mOutputs) + 1)
            Next
        End If

    End Sub

    Public ReadOnly Property GetNumOutputs() As Integer
        Get
            Return UBound(mOutputs) + 1
        End Get
    End Property

    Public ReadOnly Property GetNumPhases() As Integer
        Get
            Return UBound(mPhases) + 1
        End Get
    End Property

End Class
