' Provides a touch-screen keyboard dialog that either edits one text value or collects a user name
' and password. Callers set the mode flags (Logon, SetPW, ChgPW) and, for plain editing,
' SetExistingValue, SetUnitLoop and SetMasterCtl before showing it, because Load reads them once
' while it builds 40 key buttons, lays out the fields and labels the keys. Each key press appends
' to whichever box m_txtTarget names. Password boxes show asterisks while the real characters
' collect in m_PW and m_CFm. OK validates password entries and, in plain mode, copies the text to
' the master control; Cancel sets the Cancel flag. Most routines catch errors, show them with the
' stack trace and log them when EvLogger exists.
Imports System.Windows.Forms
Imports B310CTRL

Public Class frmkbd
    ''' <summary>
    ''' Key colours: the Cmd pair is the normal look of the keys, and the Sel pair marks the Caps
    ''' key while caps is on.
    ''' </summary>
    Dim clrCmdBack, clrCmdFore, clrCmdSelBack, clrcmdSelFore As Object
    Dim sFont As Font

    Dim m_Location As Point
    Dim m_FirstTime As Boolean
    ''' <summary>
    ''' Receives txtResult's text on OK in plain mode; it is set through SetMasterCtl.
    ''' </summary>
    Dim m_Control As Control
    Dim m_ValueString, m_LabelString, m_LoopName As String
    ''' <summary>
    ''' m_Caps is -1 while caps is on and 0 otherwise. As an Integer it starts at 0, so the keys
    ''' first show SMALLCHRS.
    ''' </summary>
    Dim m_Unit, m_Loop, m_iChangeItem, m_Caps As Integer
    ''' <summary>
    ''' Character slots: 0-9 hold digits, 10-35 LARGECHRS, 40-65 SMALLCHRS and 80-83 punctuation.
    ''' Every other slot stays empty, so a key pointing at one shows no caption.
    ''' </summary>
    Dim sChar(99) As String
    ''' <summary>
    ''' Maps a key's Tag (0-39) to an sChar slot, which decides the character each key shows and
    ''' types.
    ''' </summary>
    Dim iBtnOrder(39) As Integer
    ''' <summary>
    ''' Captions for the special keys; only slots 0-6 are read, by FillSPButtons.
    ''' </summary>
    Dim spChars(9) As String
    Dim m_Cancel As Boolean
    ''' <summary>
    ''' With all three False the form edits a plain value. They are read only during Load.
    ''' </summary>
    Dim m_Logon, m_ChgPW, m_SetPW As Boolean
    ''' <summary>
    ''' The box that key presses, Backspace and Clear act on. FillButtons starts it at txtResult (or
    ''' txtPW under ChgPW), and clicking a box switches it.
    ''' </summary>
    Dim m_txtTarget As Control
    ''' <summary>
    ''' Unmasked text behind txtPW and txtCfm. Each holds one character per asterisk shown in its
    ''' box.
    ''' </summary>
    Dim m_PW, m_CFm As String
    'Incoming property declarations--------------------------------------------------
    Public ReadOnly Property Cancel() As Boolean
        Get
            ' True only after the Cancel button; OK sets it False, and before either it is False.
            Return m_Cancel
        End Get

    End Property
    Private Sub frmkbd_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Panel1 is inset 10 px from every edge of the form.
            PositionDialog(Me)
            With Panel1
                .Left = 10
                .Top = 10
                .Width = Me.Width - 20
                .Height = Me.Height - 20
                .BorderStyle = BorderStyle.Fixed3D
            End With
            'display
            FillSPChars()
            ' Order matters: FillChars and FillBtnOrder fill the tables, and FillButtons creates
            ' the keys, before FillButtonWithChars reads both. FillSPChars has to precede
            ' FillSPButtons, which uses its captions.
            FillChars()
            FillBtnOrder()
            FillButtons()
            FillButtonWithChars()
            FillSPButtons()
            Me.cmdCancel.Focus()

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:KeyBD-Load")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)

        Finally

        End Try
    End Sub
    'FILLING ROUTINES----------------------------------------------------------------
    Private Sub FillSPButtons()
        Try
            ' The Caps key shows two resource words joined by a space.
            cmdCaps.Text = spChars(0) & " " & spChars(1)
            cmdClear.Text = spChars(2)
            cmdSpace.Text = spChars(3)
            cmdBackSp.Text = spChars(4)
            cmdOK.Text = spChars(5)
            cmdCancel.Text = spChars(6)
            ' Only plain editing and ChgPW preload the caller's value and title; Logon and SetPW
            ' start with an empty txtResult. Under ChgPW, lblLoopName keeps the "User Name:" text
            ' that FillButtons gave it.
            If Not m_Logon And Not m_SetPW Then
                txtResult.Text = m_ValueString
                lblTitle.Text = m_LabelString
                If Not m_ChgPW Then lblLoopName.Text = m_LoopName
            Else
                txtResult.Text = ""
            End If
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:KeyBd-FillSPButtons")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub
    Private Sub FillSPChars()
        Dim i As Integer
        Try
            ' Blanks all ten slots so the unused slots 7-9 are empty strings rather than Nothing.
            For i = 0 To 9
                spChars(i) = ""
            Next
            'special chars
            spChars(0) = RM.Rs("CAPS")
            spChars(1) = RM.Rs("LOCK")
            spChars(2) = RM.Rs("CLR")
            spChars(3) = RM.Rs("SPACE")
            spChars(4) = RM.Rs("BKSP")
            spChars(5) = RM.Rs("OK")
            spChars(6) = RM.Rs("CAN")
            spChars(7) = "" 'mu 13H "Clr"
            spChars(8) = "" 'nu 47H "S+"
            spChars(9) = "" 'alpha />
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:KeyBD-FillSPChars")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub
    Private Sub FillChars()
        Dim i As Integer
        Dim sNums As String
        Dim sLargeChrs As String
        Dim sSmallChrs As String
        Try
            ' Blanks all 100 slots so gaps between the ranges give empty captions.
            For i = 0 To 99
                sChar(i) = ""
            Next
            sNums = RM.Rs("NUMBERS")
            For i = 0 To 9
                ' Mid is 1-based, so slot i gets character i+1. A resource string shorter than the
                ' range leaves the trailing slots empty, because Mid past the end returns "".
                sChar(i) = Mid(sNums, i + 1, 1)
            Next
            sLargeChrs = RM.Rs("LARGECHRS")
            For i = 0 To 25
                ' The upper and lower copies of a letter end up 30 slots apart (10-35 against
                ' 40-65), which is the offset FillBtnOrder adds when caps is off.
                sChar(i + 10) = Mid(sLargeChrs, i + 1, 1)
            Next
            sSmallChrs = RM.Rs("SMALLCHRS")
            For i = 0 To 25
                sChar(i + 40) = Mid(sSmallChrs, i + 1, 1)
            Next
            sChar(36) = ""  '   level im 108H
            sChar(37) = "" '    level uparrow 109H
            sChar(66) = "" '    level dn arrow 304H
            sChar(67) = "" '    less than 3C
            ' Fixed punctuation, not taken from resources, so these keys read the same in both
            ' cases.
            sChar(80) = "/" '    /
            sChar(81) = "%" '    %
            sChar(82) = "," '    ,
            sChar(83) = "." '    .
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:KeyBd-FillChars")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub
    Private Sub FillBtnOrder()
        Dim i As Integer
        Try
            ' Tags 0-9 read slots 1-9 and then 0, so the top row runs 1 to 9 with 0 last.
            iBtnOrder(0) = 1 : iBtnOrder(1) = 2 : iBtnOrder(2) = 3 : iBtnOrder(3) = 4 : iBtnOrder(4) = 5
            iBtnOrder(5) = 6 : iBtnOrder(6) = 7 : iBtnOrder(7) = 8 : iBtnOrder(8) = 9 : iBtnOrder(9) = 0

            ' The offset picks the letter set: 0 with caps on keeps slots 10-35, and 30 otherwise
            ' shifts to 40-65. For example, tag 10 reads slot 26 (the 17th LARGECHRS character) or
            ' slot 56 (the 17th SMALLCHRS character).
            If m_Caps = -1 Then
                i = 0
            Else
                i = 30
            End If
            ' The 26 letter tags each take a different slot from 10 to 35, so every character of
            ' the letter string appears on exactly one key.
            iBtnOrder(10) = 26 + i
            iBtnOrder(11) = 32 + i
            iBtnOrder(12) = 14 + i
            iBtnOrder(13) = 27 + i
            iBtnOrder(14) = 29 + i
            iBtnOrder(15) = 34 + i
            iBtnOrder(16) = 30 + i
            iBtnOrder(17) = 18 + i
            iBtnOrder(18) = 24 + i
            iBtnOrder(19) = 25 + i
            iBtnOrder(20) = 10 + i
            iBtnOrder(21) = 28 + i
            iBtnOrder(22) = 13 + i
            iBtnOrder(23) = 15 + i
            iBtnOrder(24) = 16 + i
            iBtnOrder(25) = 17 + i
            iBtnOrder(26) = 19 + i
            iBtnOrder(27) = 20 + i
            iBtnOrder(28) = 21 + i
            ' Tags 29, 30, 38 and 39 take the punctuation slots and ignore caps.
            iBtnOrder(29) = 81
            iBtnOrder(30) = 80
            iBtnOrder(31) = 35 + i
            iBtnOrder(32) = 33 + i
            iBtnOrder(33) = 12 + i
            iBtnOrder(34) = 31 + i
            iBtnOrder(35) = 11 + i
            iBtnOrder(36) = 23 + i
            iBtnOrder(37) = 22 + i
            iBtnOrder(38) = 82
            iBtnOrder(39) = 83

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:KeyBD-FillBtnOrder")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub
    Private Sub FillButtonWithChars()
        Dim myctrl As Control
        Try

            ' Matches keys by the "btn" name prefix and uses Tag as the iBtnOrder index, so any
            ' Panel1 control named that way needs a Tag of 0-39. This also runs on each Caps
            ' toggle, relabelling the existing buttons in place.
            For Each myctrl In Panel1.Controls
                If Microsoft.VisualBasic.Left(myctrl.Name, 3) = "btn" Then
                    myctrl.Text = sChar(iBtnOrder(myctrl.Tag))
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:KeyBD-FillBtnWChars")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub
    Private Sub FillButtons()
        Dim i, j, k As Integer
        Dim btn As Button

        Try


            k = 0 : j = 0 : i = 0 : k = 0
            ' Builds 4 rows of 10 keys from (25,130). Each key is 60x50 and steps 74 right and 64
            ' down, so rows sit at Y 130, 194, 258 and 322, and the last key ends at X 751, Y 372.
            m_Location.X = 25 : m_Location.Y = 130
            For k = 0 To 3
                For j = 0 To 9
                    btn = New Button
                    ' The name number i and the Tag k*10+j are the same value from 0 to 39; the
                    ' Tag is what picks the caption.
                    btn.Name = "btn" & i
                    btn.Enabled = True
                    btn.Font = sNumInFont ' TYPE GOES MAYBE WITH A SPECIAL CHAR FONT,IN FONT PROPERTY
                    btn.Tag = k * 10 + j
                    btn.BackColor = clrCmdBack
                    btn.ForeColor = clrCmdFore
                    btn.Width = 60 : btn.Height = 50
                    btn.Location = New Point(m_Location.X, m_Location.Y)
                    m_Location.X = m_Location.X + 74
                    ' All 40 keys share one handler, which types the pressed button's Text, so a
                    ' key's caption is exactly what it enters.
                    AddHandler btn.Click, New System.EventHandler(AddressOf Me.mycmdNumButtonHandler_Click)
                    Panel1.Controls.Add(btn)
                    i = i + 1
                Next
                m_Location.X = 25 : m_Location.Y = m_Location.Y + 64
            Next

            ' Default typing target; the ChgPW branch below moves it to txtPW.
            m_txtTarget = txtResult
            'UPDLB
            With lblLoopName
                .Left = 25
                .Top = 10
                .Width = 154
                .Height = 30
                .BorderStyle = BorderStyle.Fixed3D
                .Font = sNumInUdlFont
                .TextAlign = ContentAlignment.MiddleLeft
            End With
            With lblTitle
                ' lblTitle starts 10 px right of lblLoopName, at X 189 with width 436, so its
                ' right edge is 625. txtResult sits under it at Y 50.
                .Left = lblLoopName.Left + lblLoopName.Width + 10
                .Top = 10
                .Width = 436
                .Height = 30
                .BorderStyle = BorderStyle.Fixed3D
                .Font = sNumInUdlFont
                .TextAlign = ContentAlignment.MiddleCenter
            End With
            With txtResult
                .Left = lblTitle.Left
                .Top = lblTitle.Top + lblTitle.Height + 10
                .Width = lblTitle.Width
                .Height = 30
                .TextAlign = HorizontalAlignment.Center
                .Font = s20Font
                .TextAlign = HorizontalAlignment.Center
            End With
            'set PW and CFM to invisible until needed
            txtPW.Visible = False
            ' Password boxes and their labels stay hidden in plain mode; the branches below show
            ' only what each mode needs.
            txtCfm.Visible = False
            lblPW.Visible = False
            lblCfm.Visible = False
            'Logon Word    ------------------
            'this next part assumes txtResult is the username
            With lblPW
                ' lblPW and lblCfm line up under lblLoopName at Y 50 and Y 90, level with the
                ' second and third input rows.
                .Left = lblLoopName.Left
                .Top = lblLoopName.Top + lblLoopName.Height + 10
                .Width = lblLoopName.Width
                .Height = 30
                .TextAlign = ContentAlignment.MiddleLeft
                .Font = s16Font
            End With
            With lblCfm
                .Left = lblLoopName.Left
                .Top = lblPW.Top + lblPW.Height + 10
                .Width = lblLoopName.Width
                .Height = 30
                .TextAlign = ContentAlignment.MiddleLeft
                .Font = s16Font
            End With
            ' Logon: txtResult takes the user name and txtPW, at Y 90, the password. txtCfm stays
            ' hidden, and lblLoopName gives way to the "User Name:" label in lblPW.
            If m_Logon Then
                With txtPW
                    'is there room for PW and CFM?
                    .Left = lblTitle.Left
                    .Top = txtResult.Top + txtResult.Height + 10
                    .Width = lblTitle.Width
                    .Height = 30
                    .TextAlign = HorizontalAlignment.Center
                    .Font = s20Font
                    .TextAlign = HorizontalAlignment.Center
                    .Text = ""
                    lblTitle.Text = "Enter User Name and Password"
                    lblTitle.Visible = True
                    txtPW.Visible = True
                    lblLoopName.Visible = False
                    lblPW.Text = "User Name:"
                    lblCfm.Text = "Password:"
                    lblPW.Visible = True
                    lblCfm.Visible = True
                End With
            ElseIf m_ChgPW Or m_SetPW Then
                ' ChgPW and SetPW: lblTitle is hidden and txtResult moves up to Y 10, so txtPW
                ' lands at Y 50 and txtCfm at Y 90, level with lblPW and lblCfm. The unboxed
                ' lblLoopName labels the top row.
                lblLoopName.BorderStyle = BorderStyle.None
                lblLoopName.Font = s20Font ' not sNumInudlFont
                lblTitle.Visible = False
                With txtResult
                    .Top = lblTitle.Top
                End With
                With txtPW
                    .Left = lblTitle.Left
                    .Top = txtResult.Top + txtResult.Height + 10
                    .Width = lblTitle.Width
                    .Height = 30
                    .TextAlign = HorizontalAlignment.Center
                    .Font = s20Font
                    .TextAlign = HorizontalAlignment.Center
                    .Text = ""
                    .Visible = True
                End With
                With txtCfm
                    .Left = lblTitle.Left
                    .Top = txtPW.Top + txtPW.Height + 10
                    .Width = lblTitle.Width
                    .Height = 30
                    .TextAlign = HorizontalAlignment.Center
                    .Font = s20Font
                    .TextAlign = HorizontalAlignment.Center
                    .Text = ""
                    .Visible = True
                End With
                'may use the lblpw and lblcfm AND MAY use txtpw cfm
                If m_ChgPW Then
                    ' ChgPW hides txtResult and shows lblTitle in its place, so the user name is
                    ' not typed here. txtResult still gets the value from SetExistingValue, which
                    ' UserName returns, and typing starts in the old-password box.
                    lblLoopName.Text = "User Name:"
                    lblPW.Text = "Old Password:"
                    lblCfm.Text = "New Password:"
                    txtResult.Visible = False
                    lblTitle.Visible = True
                    lblTitle.Font = s20Font
                    m_txtTarget = txtPW
                ElseIf m_SetPW Then
                    ' SetPW keeps txtResult visible for the user name and leaves it as the
                    ' starting target.
                    lblLoopName.Text = "User Name:"
                    lblPW.Text = "Password:"
                    lblCfm.Text = "Confirm PW:"
                End If
                lblLoopName.Visible = True
                lblPW.Visible = True
                lblCfm.Visible = True
            End If
            'SPECIAL CHARS
            With cmdCaps
                ' Caps sits at X 645, 20 px right of the title column, at Y 71.
                .Left = lblTitle.Left + lblTitle.Width + 20
                .Top = 71
                .Width = 120 : .Height = 50
                .TextAlign = ContentAlignment.MiddleCenter
                .BackColor = clrCmdBack
                .ForeColor = clrCmdFore
                .Font = s20Font
            End With
            With cmdClear
                .Left = lblLoopName.Left
                ' The bottom row sits at Y 385, 13 px below the last key row, with 14 px gaps:
                ' Clear at 25, BackSp at 136, Space at 247, OK at 543 and Cancel at 654.
                .Top = 385
                .Width = 97 : .Height = 50
                .TextAlign = ContentAlignment.MiddleCenter
                .BackColor = clrCmdBack
                .ForeColor = clrCmdFore
                .Font = s20Font
            End With
            With cmdBackSp
                .Left = cmdClear.Left + cmdClear.Width + 14
                .Top = 385
                .Width = 97 : .Height = 50
                .TextAlign = ContentAlignment.MiddleCenter
                .BackColor = clrCmdBack
                .ForeColor = clrCmdFore
                .Font = s20Font
            End With
            With cmdSpace
                .Left = cmdBackSp.Left + cmdBackSp.Width + 14
                .Top = 385
                ' 123 * 2.29 = 281.67, which is rounded to 282 when stored in the Integer Width.
                .Width = 123 * 2.29 : .Height = 50
                .TextAlign = ContentAlignment.MiddleCenter
                .BackColor = clrCmdBack
                .ForeColor = clrCmdFore
                .Font = s20Font
            End With
            With cmdOK
                .Left = cmdSpace.Left + cmdSpace.Width + 14
                .Top = 385
                .Width = 97 : .Height = 50
                .TextAlign = ContentAlignment.MiddleCenter
                .BackColor = clrCmdBack
                .ForeColor = clrCmdFore
                .Font = s20Font
            End With
            With cmdCancel
                .Left = cmdOK.Left + cmdOK.Width + 14
                .Top = 385
                .Width = 97 : .Height = 50
                .TextAlign = ContentAlignment.MiddleCenter
                .BackColor = clrCmdBack
                .ForeColor = clrCmdFore
                .Font = s20Font
            End With
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:KeyBD-FillButtons")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub


    'OTHER FUNCTION AND SUBROUTINES -------------------------------------------------
    Private Sub mycmdNumButtonHandler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Mask password PW and CFm to *****
        Try
            ' While m_FirstTime is True the first key replaces txtResult's contents instead of
            ' appending; any key press then clears the flag.
            If m_FirstTime Then txtResult.Text = ""
            ' Plain targets get the key caption. Password targets show an asterisk while the
            ' caption goes into m_PW or m_CFm, keeping one hidden character per asterisk.
            If m_txtTarget Is txtResult Then
                txtResult.Text = txtResult.Text & CType(sender, Button).Text
            ElseIf m_txtTarget Is txtPW Then
                txtPW.Text = txtPW.Text & "*"
                m_PW = m_PW & CType(sender, Button).Text
            ElseIf m_txtTarget Is txtCfm Then
                txtCfm.Text = txtCfm.Text & "*"
                m_CFm = m_CFm & CType(sender, Button).Text
            End If
            m_FirstTime = False
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Keybd_Button")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        End Try
    End Sub

    Public Sub SetMasterCtl(ByVal x As Control)
        Try
            ' Must be called before OK in plain mode, since cmdOK writes to this control's Text. A
            ' Nothing control makes that write fail, and the error is reported by cmdOK's catch.
            m_Control = x
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:KEYBD-SetMasterCTL")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try

    End Sub

    Public Sub SetExistingValue(ByVal x As String, ByVal y As String)
        Try

            ' x is the title and y the starting value. Both are read at Load, so this call must
            ' come before the form is shown.
            m_ValueString = y
            m_LabelString = x
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:KEYBD-SetExistValue")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub
    Public Sub SetUnitLoop(ByVal iUnit As Integer, ByVal iLoop As Integer)
        Try
            m_Unit = iUnit
            m_Loop = iLoop
            ' The resolved name is shown in lblLoopName at Load, outside the Logon and SetPW
            ' modes.
            m_LoopName = GetLoopName(m_Unit, m_Loop)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:KEYBD-SetUnitLoop")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    Public Sub SetChangeItem(ByVal iChg As Integer)
        Try
            m_iChangeItem = iChg
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:KEYBD-SetChgItem")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub
    Private Sub cmdBackSp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBackSp.Click
        Try
            ' Removes the last character of the target. For password boxes the same character
            ' comes off the hidden string, which relies on both having equal length. Empty boxes
            ' are skipped so Mid is never asked for a length of -1.
            If m_txtTarget Is txtResult Then
                If Len(txtResult.Text) > 0 Then
                    txtResult.Text = Mid(txtResult.Text, 1, Len(txtResult.Text) - 1)
                End If
            ElseIf m_txtTarget Is txtPW Then
                If Len(txtPW.Text) > 0 Then
                    txtPW.Text = Mid(txtPW.Text, 1, Len(txtPW.Text) - 1)
                    m_PW = Mid(m_PW, 1, Len(m_PW) - 1)
                End If
            ElseIf m_txtTarget Is txtCfm Then
                If Len(txtCfm.Text) > 0 Then
                    txtCfm.Text = Mid(txtCfm.Text, 1, Len(txtCfm.Text) - 1)
                    m_CFm = Mid(m_CFm, 1, Len(m_CFm) - 1)
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:KEYBD-cmdBackSp")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        Try
            ' Password boxes clear the display and the hidden text together to keep them aligned.
            If m_txtTarget Is txtResult Then
                txtResult.Text = ""
            ElseIf m_txtTarget Is txtPW Then
                txtPW.Text = ""
                m_PW = ""
            ElseIf m_txtTarget Is txtCfm Then
                txtCfm.Text = ""
                m_CFm = ""
            End If
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:KEYBD-cmdClear")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    Private Sub cmdSpace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSpace.Click
        Try
            txtResult.Text = txtResult.Text & " "
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:KEYBD-cmdSpace")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            ' Callers read this through Cancel after the form closes.
            m_Cancel = True
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:KEYBD-cmdCancel")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            ' m_Cancel is cleared first; a failed check below exits with the form still open.
            m_Cancel = False
            ' Only plain mode writes back to the master control. Password modes leave callers to
            ' read UserName, Password and ConfirmText.
            If Not m_Logon And Not m_SetPW And Not m_ChgPW Then m_Control.Text = txtResult.Text
            'check PW and PWCFM
            If m_SetPW Then
                ' For example, "abcde" against "abcdf" is refused here before the length check
                ' runs.
                If Not m_PW = m_CFm Then
                    'pw and CFM DO NOT match
                    MsgBox("Password and Confirmation must match.", 0, "QUAVOVEX Security System")
                    Exit Sub
                End If
            End If
            'PW long enough? ONLY CHANGEPW or SETPW need it
            If m_SetPW Or m_ChgPW Then
                ' The length is checked on m_CFm, which holds the confirmation under SetPW and the
                ' new password under ChgPW. "abcd" (4) is refused and "abcde" passes. Logon skips
                ' both checks.
                If Len(m_CFm) < 5 Then
                    MsgBox("Password must be at least 5 charcaters.", 0, "QUAVOVEX Security System")
                    Exit Sub
                End If
            End If
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:KEYBD-cmdOK")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub
    '------for logon
    Public Property Logon() As Boolean
        Get
            ' Read only during Load, so it must be set before the form is shown. If Logon and
            ' ChgPW or SetPW are both set, FillButtons uses the Logon layout.
            Return m_Logon
        End Get
        Set(ByVal Value As Boolean)
            m_Logon = Value
        End Set
    End Property
    Public Property SetPW() As Boolean
        Get
            Return m_SetPW
        End Get
        Set(ByVal Value As Boolean)
            m_SetPW = Value
        End Set
    End Property
    Public Property ChgPW() As Boolean
        Get
            Return m_ChgPW
        End Get
        Set(ByVal Value As Boolean)
            m_ChgPW = Value
        End Set
    End Property
    Public ReadOnly Property UserName() As String
        Get
            ' Returns the visible user-name text, including the preloaded value under ChgPW.
            Return txtResult.Text
        End Get
    End Property
    Public ReadOnly Property Password() As String
        Get
            ' Unmasked password; under ChgPW this is the old password.
            Return m_PW
        End Get
    End Property
    Public ReadOnly Property ConfirmText() As String
        Get
            ' The confirmation under SetPW, or the new password under ChgPW.
            Return m_CFm
        End Get
    End Property

    Private Sub cmdCaps_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCaps.Click
        Try
            ' Toggles between -1 and 0, showing the Sel colours while caps is on. Text already
            ' typed is unchanged.
            If m_Caps = -1 Then
                m_Caps = 0
                Me.cmdCaps.ForeColor = clrCmdFore
                Me.cmdCaps.BackColor = clrCmdBack
            Else
                m_Caps = -1
                Me.cmdCaps.ForeColor = clrcmdSelFore
                Me.cmdCaps.BackColor = clrCmdSelBack
            End If
            ' The order table must be rebuilt before relabelling, because FillButtonWithChars
            ' reads it.
            FillBtnOrder()
            FillButtonWithChars()
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:KEYBD-cmdCaps")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(clsQUAVOVEXEventLogger.LogType.ERR, clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)
        Finally

        End Try
    End Sub

    Private Sub Panel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint

    End Sub

    Private Sub txtResult_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtResult.MouseMove
        ' Collapses any selection as the mouse moves, so dragging cannot select text; typed keys
        ' always append at the end.
        txtResult.SelectionLength = 0
    End Sub
    Private Sub txtResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtResult.Click
        m_txtTarget = txtResult
        ' In logon and password modes, tapping the user-name box empties it; plain mode keeps its
        ' text.
        If m_Logon Or m_ChgPW Or m_SetPW Then txtResult.Text = ""
    End Sub
    Private Sub txtPW_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtPW.MouseMove
        txtPW.SelectionLength = 0
    End Sub
    Private Sub txtPW_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPW.Click
        m_txtTarget = txtPW
        ' Empties both the display and the hidden text, so the asterisk count and m_PW stay equal.
        txtPW.Text = ""
        m_PW = ""
    End Sub
    Private Sub txtCfm_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtCfm.MouseMove
        txtCfm.SelectionLength = 0
    End Sub
    Private Sub txtCfm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCfm.Click
        ' Switches typing to the confirmation box and starts it empty, clearing m_CFm with it.
        m_txtTarget = txtCfm
        txtCfm.Text = ""
        m_CFm = ""
    End Sub
End Class
