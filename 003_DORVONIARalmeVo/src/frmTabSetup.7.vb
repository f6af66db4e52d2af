' Handles events for the setup form: it owner-draws the three module status lists, switches
' maintenance mode on and off behind a key file on a drive, links the backup option checkboxes,
' and runs the user-security page. The shared MaintModeTimer ties these together. Entering
' maintenance mode sets it to 300 and exiting sets it to 0, and each DrawItem handler reads it to
' decide whether the Good and Errors columns appear. The security page keeps lstOper, lstSupv and
' lstAdmins in step with gSecurityObj at privilege levels 20, 10 and 0. The move, add and remove
' buttons change both, and RefreshAdminPage rebuilds the lists from gSecurityObj.
Imports System.IO
Imports B310CTRL.clsQUAVOVEXEventLogger
Imports System.Management

Partial Public Class frmTabSetup : Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Owner-draws one row of Unit2Modules. Row 0 is always a header, whatever item 0 holds. Every
    ''' other item is a pipe-separated string whose fields are drawn at x offsets 2, 122, 182 and
    ''' 242 from the row's left edge, and the last two only while MaintModeTimer &gt; 0. Example:
    ''' 'Pump|Ready|15|2|' draws Pump, Ready, 15 and 2, but with the timer at 0 only Pump and Ready
    ''' show. A field is drawn only when a pipe follows it, so the last field needs a trailing pipe.
    ''' </summary>
    Private Sub Unit2Modules_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles Unit2Modules.DrawItem
        Dim w As Integer, res As String
        Dim myFnt As Font = New Font("Arial", 9, FontStyle.Bold)
        Dim myBrush As Brush
        Dim myBrush2 As Brush
        ' Selected rows get white text on blue, others black text on Gainsboro; myBrush paints the
        ' text and myBrush2 the background.
        If Unit2Modules.GetSelected(e.Index) Then
            myBrush = New SolidBrush(Color.White)
            myBrush2 = New SolidBrush(Color.Blue)
        Else
            myBrush = New SolidBrush(Color.Black)
            myBrush2 = New SolidBrush(Color.Gainsboro)
        End If
        'has to have a rect because left gets reset on lastfilename when highlighted from previous read
        Dim r As Rectangle = sender.GetItemRectangle(e.Index)
        ' The background is filled before any text so that text from an earlier paint of this row
        ' is covered.
        e.Graphics.FillRectangle(myBrush2, r)
        If e.Index = 0 Then
            e.Graphics.DrawString("Module", myFnt, myBrush, r.Left + 2, r.Top)
            e.Graphics.DrawString("Status", myFnt, myBrush, r.Left + 122, r.Top)
            ' The Good and Errors headings appear only while the extra data columns are drawn
            ' below; cmdMaint_Click repaints the form after changing the timer, so headings and
            ' data switch together.
            If MaintModeTimer > 0 Then
                e.Graphics.DrawString("Good", myFnt, myBrush, r.Left + 182, r.Top)
                e.Graphics.DrawString("Errors", myFnt, myBrush, r.Left + 232, r.Top)
            End If
        ElseIf e.Index < Unit2Modules.Items.Count Then
            res = CStr(Unit2Modules.Items(e.Index))
            ' InStr is 1-based, so w is the position of the first pipe, or 0 if there is none.
            ' Left keeps the w-1 characters before it and Right keeps the Len-w characters after
            ' it, so 'Pump|Ready|' gives 'Pump' and leaves 'Ready|'.
            w = InStr(res, "|")
            ' An empty field (pipe at position 1) is neither drawn nor stripped, so the next InStr
            ' finds the same pipe and every later field on the row is skipped as well.
            If w > 1 Then
                Dim s As String = Microsoft.VisualBasic.Left(res, w - 1)
                e.Graphics.DrawString(s, myFnt, myBrush, r.Left + 2, r.Top)
                res = Microsoft.VisualBasic.Right(res, Len(res) - w)
            End If
            w = InStr(res, "|")
            If w > 1 Then
                Dim s As String = Microsoft.VisualBasic.Left(res, w - 1)
                e.Graphics.DrawString(s, myFnt, myBrush, r.Left + 122, r.Top)
                res = Microsoft.VisualBasic.Right(res, Len(res) - w)
            End If
            If MaintModeTimer > 0 Then
                w = InStr(res, "|")
                If w > 1 Then
                    Dim s As String = Microsoft.VisualBasic.Left(res, w - 1)
                    e.Graphics.DrawString(s, myFnt, myBrush, r.Left + 182, r.Top)
                    res = Microsoft.VisualBasic.Right(res, Len(res) - w)
                End If
                w = InStr(res, "|")
                If w > 1 Then
                    Dim s As String = Microsoft.VisualBasic.Left(res, w - 1)
                    e.Graphics.DrawString(s, myFnt, myBrush, r.Left + 242, r.Top)
                End If
            End If
        End If
        ' The font and both brushes are created on every draw call, so they are disposed here to
        ' release their GDI+ resources.
        myFnt.Dispose()
        myBrush.Dispose()
        myBrush2.Dispose()
    End Sub
    ''' <summary>
    ''' Draws Unit3Modules the same way as Unit2Modules_DrawItem; a change to the row format or
    ''' column offsets has to be made in all three handlers to keep the lists alike.
    ''' </summary>
    Private Sub Unit3Modules_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles Unit3Modules.DrawItem
        Dim w As Integer, res As String
        Dim myFnt As Font = New Font("Arial", 9, FontStyle.Bold)
        Dim myBrush As Brush
        Dim myBrush2 As Brush
        If Unit3Modules.GetSelected(e.Index) Then
            myBrush = New SolidBrush(Color.White)
            myBrush2 = New SolidBrush(Color.Blue)
        Else
            myBrush = New SolidBrush(Color.Black)
            myBrush2 = New SolidBrush(Color.Gainsboro)
        End If
        'has to have a rect because left gets reset on lastfilename when highlighted from previous read
        Dim r As Rectangle = sender.GetItemRectangle(e.Index)
        e.Graphics.FillRectangle(myBrush2, r)
        If e.Index = 0 Then
            e.Graphics.DrawString("Module", myFnt, myBrush, r.Left + 2, r.Top)
            e.Graphics.DrawString("Status", myFnt, myBrush, r.Left + 122, r.Top)
            If MaintModeTimer > 0 Then
                e.Graphics.DrawString("Good", myFnt, myBrush, r.Left + 182, r.Top)
                e.Graphics.DrawString("Errors", myFnt, myBrush, r.Left + 232, r.Top)
            End If
        ElseIf e.Index < Unit3Modules.Items.Count Then
            res = CStr(Unit3Modules.Items(e.Index))
            w = InStr(res, "|")
            If w > 1 Then
                Dim s As String = Microsoft.VisualBasic.Left(res, w - 1)
                e.Graphics.DrawString(s, myFnt, myBrush, r.Left + 2, r.Top)
                res = Microsoft.VisualBasic.Right(res, Len(res) - w)
            End If
            w = InStr(res, "|")
            If w > 1 Then
                Dim s As String = Microsoft.VisualBasic.Left(res, w - 1)
                e.Graphics.DrawString(s, myFnt, myBrush, r.Left + 122, r.Top)
                res = Microsoft.VisualBasic.Right(res, Len(res) - w)
            End If
            If MaintModeTimer > 0 Then
                w = InStr(res, "|")
                If w > 1 Then
                    Dim s As String = Microsoft.VisualBasic.Left(res, w - 1)
                    e.Graphics.DrawString(s, myFnt, myBrush, r.Left + 182, r.Top)
                    res = Microsoft.VisualBasic.Right(res, Len(res) - w)
                End If
                w = InStr(res, "|")
                If w > 1 Then
                    Dim s As String = Microsoft.VisualBasic.Left(res, w - 1)
                    e.Graphics.DrawString(s, myFnt, myBrush, r.Left + 242, r.Top)
                End If
            End If
        End If
        myFnt.Dispose()
        myBrush.Dispose()
        myBrush2.Dispose()
    End Sub
    ''' <summary>
    ''' Draws Unit4Modules the same way as the other two DrawItem handlers.
    ''' </summary>
    Private Sub Unit4Modules_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles Unit4Modules.DrawItem
        Dim w As Integer, res As String
        Dim myFnt As Font = New Font("Arial", 9, FontStyle.Bold)
        Dim myBrush As Brush
        Dim myBrush2 As Brush
        If Unit4Modules.GetSelected(e.Index) Then
            myBrush = New SolidBrush(Color.White)
            myBrush2 = New SolidBrush(Color.Blue)
        Else
            myBrush = New SolidBrush(Color.Black)
            myBrush2 = New SolidBrush(Color.Gainsboro)
        End If
        'has to have a rect because left gets reset on lastfilename when highlighted from previous read
        Dim r As Rectangle = sender.GetItemRectangle(e.Index)
        e.Graphics.FillRectangle(myBrush2, r)
        If e.Index = 0 Then
            e.Graphics.DrawString("Module", myFnt, myBrush, r.Left + 2, r.Top)
            e.Graphics.DrawString("Status", myFnt, myBrush, r.Left + 122, r.Top)
            If MaintModeTimer > 0 Then
                e.Graphics.DrawString("Good", myFnt, myBrush, r.Left + 182, r.Top)
                e.Graphics.DrawString("Errors", myFnt, myBrush, r.Left + 232, r.Top)
            End If
        ElseIf e.Index < Unit4Modules.Items.Count Then
            res = CStr(Unit4Modules.Items(e.Index))
            w = InStr(res, "|")
            If w > 1 Then
                Dim s As String = Microsoft.VisualBasic.Left(res, w - 1)
                e.Graphics.DrawString(s, myFnt, myBrush, r.Left + 2, r.Top)
                res = Microsoft.VisualBasic.Right(res, Len(res) - w)
            End If
            w = InStr(res, "|")
            If w > 1 Then
                Dim s As String = Microsoft.VisualBasic.Left(res, w - 1)
                e.Graphics.DrawString(s, myFnt, myBrush, r.Left + 122, r.Top)
                res = Microsoft.VisualBasic.Right(res, Len(res) - w)
            End If

            If MaintModeTimer > 0 Then
                w = InStr(res, "|")
                If w > 1 Then
                    Dim s As String = Microsoft.VisualBasic.Left(res, w - 1)
                    e.Graphics.DrawString(s, myFnt, myBrush, r.Left + 182, r.Top)
                    res = Microsoft.VisualBasic.Right(res, Len(res) - w)
                End If
                w = InStr(res, "|")
                If w > 1 Then
                    Dim s As String = Microsoft.VisualBasic.Left(res, w - 1)
                    e.Graphics.DrawString(s, myFnt, myBrush, r.Left + 242, r.Top)
                End If
            End If
        End If
        myFnt.Dispose()
        myBrush.Dispose()
        myBrush2.Dispose()
    End Sub

    ''' <summary>
    ''' Switches to the backup panel: shows grpBackup, hides grpUpdate and disables cmdUpdate. It
    ''' also checks chkRecipes, whose own handler then keeps it checked.
    ''' </summary>
    Private Sub cmdBkup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBkup.Click

        grpBackup.Visible = True
        grpUpdate.Visible = False
        chkRecipes.Checked = True
        cmdUpdate.Enabled = False
    End Sub
    ''' <summary>
    ''' The backup checkboxes form a chain: checking chkBkupAll checks chkConfig, whose handler then
    ''' checks chkRecipes, and unchecking chkConfig clears chkBkupAll.
    ''' </summary>
    Private Sub chkBkupAll_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkBkupAll.CheckStateChanged
        If chkBkupAll.Checked = True Then chkConfig.Checked = True
    End Sub
    ''' <summary>
    ''' Deselects each item one by one, then sets SelectedIndex to -1; it returns at once for an
    ''' empty list.
    ''' </summary>
    Private Sub UnSelectAll(ByVal LB As ListBox)
        If LB.Items.Count <= 0 Then Exit Sub
        Dim i As Integer
        For i = 0 To LB.Items.Count - 1
            LB.SetSelected(i, False)
        Next i
        LB.SelectedIndex = -1
    End Sub
    Private Sub Unit1Modules_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Unit1Modules.Click
    End Sub
    Private Sub Unit1Modules_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Unit1Modules.MouseUp
    End Sub
    Private Sub cmdMaint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMaint.Click
        ' The current mode is read from the button caption, so the exit branch runs only when the
        ' caption is exactly 'Exit Maint. Mode'; this handler never changes the caption itself.
        If cmdMaint.Text = "Exit Maint. Mode" Then
            MaintModeState = 0
            ' Setting MaintModeTimer to 0 hides the Good and Errors columns in the module lists on
            ' the repaint at the end of this handler.
            MaintModeTimer = 0
            cmdExit.Visible = False
            cmdSvDef.Visible = False
            cmdVol.Visible = False
            Button1.Visible = False
            btnStatus.Visible = False
            btnClrErrs.Visible = False
            ' When TempType is 2, the vessel and option controls are locked outside maintenance
            ' mode. For any other value only the first three are enabled, and the rest are left as
            ' they were.
            If TempType = 2 Then
                cmbVesselSize.Enabled = False
                cmbMode.Enabled = False
                chkOvlMix.Enabled = False
                chkOvlTMFC.Enabled = False
                chkMagDrv.Enabled = False
                chkExCond.Enabled = False
                chkFOvl.Enabled = False
                chkPress.Enabled = False
            Else
                cmbVesselSize.Enabled = True
                cmbMode.Enabled = True
                chkOvlMix.Enabled = True
            End If
            lblErLog.Visible = False
            cmbLogFilter.Visible = False
            SetNormalMode()
        Else
            ' Entry needs MaintKeyPresent to return True. Without it only a message is shown and
            ' no state changes, but the log filter refresh and repaint below still run.
            If MaintKeyPresent() = True Then
                If Not EvLogger Is Nothing Then EvLogger.LogEvent(LogType.INFO, LogTargets.ALL, "Entered Maintenance Mode")
                ' The module lists show their extra columns while MaintModeTimer stays above 0.
                MaintModeTimer = 300
                cmdExit.Visible = True
                cmdVol.Visible = True
                Button1.Visible = True
                ' With TempType 2, the controls locked on exit are unlocked here; for other
                ' TempType values this branch leaves them unchanged.
                If TempType = 2 Then
                    cmbVesselSize.Enabled = True
                    cmbMode.Enabled = True
                    chkOvlMix.Enabled = True
                    chkOvlTMFC.Enabled = True
                    chkMagDrv.Enabled = True
                    chkExCond.Enabled = True
                    chkFOvl.Enabled = True
                    chkPress.Enabled = True
                End If
                btnStatus.Visible = True
                btnClrErrs.Visible = True
            Else
                MsgBox("A USB Maintenance key is required to activate this feature.", vbOKOnly, "Maintenance Mode")
            End If
        End If
        ' Runs on every path, including a missing key, so the log filter and all owner-drawn lists
        ' are redrawn for the current mode.
        Call RefreshLogFilter()
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Looks at each logical drive except A:\, C:\ and D:\ for which GetDriveType returns 2, and
    ''' tries to open MaintFolder\MaintKey.lic on it. The file is accepted only when its first 256
    ''' bytes follow the pattern checked below. Returns True at the first drive that passes, and
    ''' False when none passes or listing the drives throws.
    ''' </summary>
    Private Function MaintKeyPresent() As Boolean
        Dim driveletter() As String
        Dim drive As String
        Try
            Dim i As Integer
            Dim BytesRead As Integer
            Dim buf(512) As Byte
            Dim f As FileStream
            Try
                driveletter = System.IO.Directory.GetLogicalDrives()
                For Each drive In driveletter
                    If GetDriveType(drive) = 2 AndAlso (Not drive = "C:\" And Not drive = "D:\" And Not drive = "A:\") Then
                        Try
                            ' A missing file, or any other error on this drive, is caught by the
                            ' inner Catch, and the loop goes on to the next drive.
                            f = File.Open(drive & "MaintFolder\MaintKey.lic", FileMode.Open)   ' open file and read in contents
                            BytesRead = f.Read(buf, 0, 256)
                            For i = 0 To 255
                                ' Byte i must equal 255 - i, so the file must start 255, 254, 253
                                ' and so on, down to 0 at byte 255. The first mismatch closes the
                                ' file and moves to the next drive.
                                If buf(i) <> 255 - i Then
                                    f.Close()
                                    ' The GoTo jumps to the label just before Next, so it acts as
                                    ' a continue for the drive loop.
                                    GoTo keep_looking
                                End If
                            Next i
                            f.Close()
                            MaintKeyPresent = True
                            Exit Function
                        Catch ex As Exception
                        End Try
                    End If
keep_looking:
                Next
                MaintKeyPresent = False
                Exit Function
            Catch ex As Exception
                MaintKeyPresent = False
                Exit Function
            End Try
        Finally

        End Try
    End Function
    Private Sub lblBios_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblBios.Click, lblDLLRev.Click

    End Sub
    Private Sub chkConfig_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkConfig.CheckedChanged
        If chkConfig.Checked = True Then
            chkRecipes.Checked = True
        Else
            chkBkupAll.Checked = False
        End If
    End Sub

    Private Sub chkRecipes_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkRecipes.CheckedChanged
        chkRecipes.Checked = True
    End Sub
    Private Sub cmdBkSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBkSav.Click
        BackupSelectedFiles()
    End Sub
    ''' <summary>
    ''' Opens the service screen for this form's unit; any error is reported in a critical message
    ''' box with its stack trace.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            Dim ServiceForm As New frmService
            ' The form stays hidden while it is made an MDI child of MainForm and given
            ' miUnitNumber. It is then shown, and CurrentForm plus CurrentScreen 10 record it as
            ' the active screen.
            ServiceForm.MdiParent = MainForm
            ServiceForm.Visible = False
            ServiceForm.Unit = miUnitNumber
            ServiceForm.Show()
            CurrentForm = ServiceForm
            MainForm.ChangeScreenDisp(RM.Rs("Service Screen"))
            CurrentScreen = 10
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:AlarmMain-cmdCurrent")
        Finally
        End Try
    End Sub
    Private Sub frmTabSetup_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint

    End Sub
    ''' <summary>
    ''' Adds a user through the frmkbd dialog in password mode and places them in lstSupv. Errors
    ''' thrown along the way are shown in a message box.
    ''' </summary>
    Private Sub btnAddUsr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddUsr.Click
        Try
            Dim frmkbd1 As New frmkbd
            frmkbd1.Visible = False
            frmkbd1.SetPW = True
            frmkbd1.ShowDialog()
            ' A cancelled dialog adds nothing; the dialog is disposed before returning.
            If frmkbd1.Cancel = True Then frmkbd1.Dispose() : Exit Sub
            If Not gSecurityObj Is Nothing Then
                ' If GetUserByName returns a user, the name is taken. The check runs before
                ' AddUser, so a duplicate name is refused.
                Dim ex_user As clsUserInfo = gSecurityObj.GetUserByName(frmkbd1.UserName)
                If Not ex_user Is Nothing Then
                    MsgBox("This user name already exists.", MsgBoxStyle.OKOnly, "Security System")
                    frmkbd1.Dispose()
                    Exit Sub
                End If
                ' New users start at level 10, so they are listed in lstSupv. The list shows the
                ' name upper-cased, but AddUser receives it as typed. Clearing the selections in
                ' lstOper and lstAdmins makes the new entry the one btnRmvUsr would pick.
                gSecurityObj.AddUser(frmkbd1.UserName, frmkbd1.Password, 10)
                lstSupv.Items.Add(UCase(frmkbd1.UserName))
                lstSupv.SelectedIndex = lstSupv.Items.Count - 1
                lstOper.SelectedIndex = -1
                lstAdmins.SelectedIndex = -1
            End If
            frmkbd1.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OKOnly, "Security System")
        End Try
    End Sub
    Private Sub lstOper_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstOper.LostFocus
    End Sub
    ''' <summary>
    ''' Moves the selected lstOper user to lstSupv and sets their level to 10. The logged-on user
    ''' cannot be moved, and the name comparison ignores case.
    ''' </summary>
    Private Sub btnOtoS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOtoS.Click
        If gSecurityObj Is Nothing Then Exit Sub
        If lstOper.SelectedIndex >= 0 Then
            Dim name As String = lstOper.SelectedItem
            If UCase(gSecurityObj.CurrentUser.UserName) = UCase(name) Then
                CantChangeMsg()
                Exit Sub
            End If
            lstOper.Items.Remove(name)
            lstOper.SelectedIndex = -1
            lstSupv.Items.Add(name)
            lstSupv.SelectedIndex = lstSupv.Items.Count - 1
            gSecurityObj.ChangePermissionLevel(name, 10)
        End If
    End Sub
    ''' <summary>
    ''' Shared refusal shown by the move and remove buttons when the target is the logged-on user.
    ''' </summary>
    Private Sub CantChangeMsg()
        Dim msg As String = "Changing the attributes of the currently logged on user is not permitted."
        msg = msg & " Log Off and Log On as a different administrator."
        MsgBox(msg, MsgBoxStyle.OKOnly, "Security System")
    End Sub
    ''' <summary>
    ''' Moves the selected lstSupv user to lstAdmins at level 0, with the same guard against the
    ''' logged-on user.
    ''' </summary>
    Private Sub btnStoA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStoA.Click
        If gSecurityObj Is Nothing Then Exit Sub
        If lstSupv.SelectedIndex >= 0 Then
            Dim name As String = lstSupv.SelectedItem
            If UCase(gSecurityObj.CurrentUser.UserName) = UCase(name) Then
                CantChangeMsg()
                Exit Sub
            End If
            lstSupv.Items.Remove(name)
            lstSupv.SelectedIndex = -1
            lstAdmins.Items.Add(name)
            lstAdmins.SelectedIndex = lstAdmins.Items.Count - 1
            gSecurityObj.ChangePermissionLevel(name, 0)
        End If
    End Sub
    ''' <summary>
    ''' Moves the selected lstSupv user to lstOper at level 20, with the same guard against the
    ''' logged-on user.
    ''' </summary>
    Private Sub btnStoO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStoO.Click
        If gSecurityObj Is Nothing Then Exit Sub
        If lstSupv.SelectedIndex >= 0 Then
            Dim name As String = lstSupv.SelectedItem
            If UCase(gSecurityObj.CurrentUser.UserName) = UCase(name) Then
                CantChangeMsg()
                Exit Sub
            End If
            lstSupv.Items.Remove(name)
            lstSupv.SelectedIndex = -1
            lstOper.Items.Add(name)
            lstOper.SelectedIndex = lstOper.Items.Count - 1
            gSecurityObj.ChangePermissionLevel(name, 20)
        End If
    End Sub
    ''' <summary>
    ''' Moves the selected lstAdmins user to lstSupv at level 10, with the same guard against the
    ''' logged-on user.
    ''' </summary>
    Private Sub btnAtoS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAtoS.Click
        If gSecurityObj Is Nothing Then Exit Sub
        If lstAdmins.SelectedIndex >= 0 Then
            Dim name As String = lstAdmins.SelectedItem
            If UCase(gSecurityObj.CurrentUser.UserName) = UCase(name) Then
                CantChangeMsg()
                Exit Sub
            End If
            lstAdmins.Items.Remove(name)
            lstAdmins.SelectedIndex = -1
            lstSupv.Items.Add(name)
            lstSupv.SelectedIndex = lstSupv.Items.Count - 1
            gSecurityObj.ChangePermissionLevel(name, 10)
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the security page from gSecurityObj. When security is enabled, it refills the three
    ''' lists and selects the matching logoff interval; when disabled, it empties and disables the
    ''' lists, buttons and ComboBox1.
    ''' </summary>
    Private Sub RefreshAdminPage()
        If gSecurityObj Is Nothing Then Exit Sub
        ' If this changes chkEnSec, its CheckedChanged handler runs, writes the same value back to
        ' gSecurityObj and calls this method again. The second pass changes nothing, so the
        ' nesting stops after one level.
        chkEnSec.Checked = gSecurityObj.Enabled
        If chkEnSec.Checked Then
            lstOper.Enabled = True : lstOper.Items.Clear()
            lstSupv.Enabled = True : lstSupv.Items.Clear()
            lstAdmins.Enabled = True : lstAdmins.Items.Clear()
            btnAddUsr.Enabled = True
            btnRmvUsr.Enabled = True
            Dim coll As Collection = gSecurityObj.Users
            Dim ui As clsUserInfo
            For Each ui In coll
                ' Levels 20, 10 and 0 go to lstOper, lstSupv and lstAdmins. A user at any other
                ' level appears in no list, and the user 'Service' is kept out of lstAdmins.
                If ui.PrivilegeLevel = 20 Then
                    lstOper.Items.Add(ui.UserName)
                ElseIf ui.PrivilegeLevel = 10 Then
                    lstSupv.Items.Add(ui.UserName)
                ElseIf ui.PrivilegeLevel = 0 Then
                    If ui.UserName <> "Service" Then lstAdmins.Items.Add(ui.UserName)
                End If
            Next
            ComboBox1.Enabled = True
            ' Maps gLogOffTime back to a ComboBox1 index, the reverse of
            ' ComboBox1_SelectedIndexChanged; for example, 900 selects index 2. A value not in
            ' this table leaves the selection as it was. A changed index raises
            ' SelectedIndexChanged, which writes the same gLogOffTime back and sets LogOffTimer to
            ' 0.
            If gLogOffTime = 0 Then
                ComboBox1.SelectedIndex = 0
            ElseIf gLogOffTime = 300 Then
                ComboBox1.SelectedIndex = 1
            ElseIf gLogOffTime = 900 Then
                ComboBox1.SelectedIndex = 2
            ElseIf gLogOffTime = 1800 Then
                ComboBox1.SelectedIndex = 3
            ElseIf gLogOffTime = 3600 Then
                ComboBox1.SelectedIndex = 4
            ElseIf gLogOffTime = 7200 Then
                ComboBox1.SelectedIndex = 5
            ElseIf gLogOffTime = 14400 Then
                ComboBox1.SelectedIndex = 6
            End If
        Else
            lstOper.Items.Clear()
            lstOper.Enabled = False
            lstSupv.Items.Clear()
            lstSupv.Enabled = False
            lstAdmins.Items.Clear()
            lstAdmins.Enabled = False
            btnAddUsr.Enabled = False
            btnRmvUsr.Enabled = False
            ComboBox1.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Copies the checkbox state into gSecurityObj and rebuilds the page; only enabling is logged.
    ''' </summary>
    Private Sub chkEnSec_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnSec.CheckedChanged
        If gSecurityObj Is Nothing Then Exit Sub
        gSecurityObj.Enabled = chkEnSec.Checked
        If chkEnSec.Checked Then
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(LogType.INFO, LogTargets.ALL, "Enabled Secured Mode Operation")
        End If
        RefreshAdminPage()
    End Sub
    ''' <summary>
    ''' A click in any of the three lists clears the selection in the other two, so btnRmvUsr finds
    ''' a selection only in the list clicked last.
    ''' </summary>
    Private Sub lstAdmins_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstAdmins.Click
        lstSupv.SelectedIndex = -1
        lstOper.SelectedIndex = -1
    End Sub
    Private Sub lstOper_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstOper.Click
        lstAdmins.SelectedIndex = -1
        lstSupv.SelectedIndex = -1
    End Sub
    Private Sub lstSupv_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSupv.Click
        lstAdmins.SelectedIndex = -1
        lstOper.SelectedIndex = -1
    End Sub
    ''' <summary>
    ''' Takes the selected user from lstAdmins, else lstSupv, else lstOper, and refuses the
    ''' logged-on user. After a Yes confirmation, it removes the user from gSecurityObj and rebuilds
    ''' all three lists with RefreshAdminPage instead of editing them directly. Nothing is removed
    ''' when gSecurityObj is Nothing.
    ''' </summary>
    Private Sub btnRmvUsr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRmvUsr.Click
        Dim msg As String, result As Long, username As String
        username = ""
        If lstAdmins.SelectedIndex >= 0 Then
            username = lstAdmins.SelectedItem
        ElseIf lstSupv.SelectedIndex >= 0 Then
            username = lstSupv.SelectedItem
        ElseIf lstOper.SelectedIndex >= 0 Then
            username = lstOper.SelectedItem
        End If
        If username = "" Then
            MsgBox("Select a user from one of the lists before pressing Remove", _
             MsgBoxStyle.OKOnly, "Security System")
            Exit Sub
        End If
        If Not gSecurityObj Is Nothing Then
            If UCase(gSecurityObj.CurrentUser.UserName) = UCase(username) Then
                CantChangeMsg()
                Exit Sub
            End If
            msg = "Are you sure you want to remove user " & username & " from the security system?"
            result = MsgBox(msg, MsgBoxStyle.YesNo, "Security System")
            If result = MsgBoxResult.No Then Exit Sub
            gSecurityObj.RemoveUser(username)
            Call RefreshAdminPage()
        End If
    End Sub
    ''' <summary>
    ''' Indexes 0 to 6 set gLogOffTime to 0, 300, 900, 1800, 3600, 7200 or 14400; any other index
    ''' leaves it unchanged. LogOffTimer is set back to 0 on every index change.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        Select Case (ComboBox1.SelectedIndex)
            Case 0
                gLogOffTime = 0
            Case 1
                gLogOffTime = 5 * 60
            Case 2
                gLogOffTime = 15 * 60
            Case 3
                gLogOffTime = 30 * 60
            Case 4
                gLogOffTime = 60 * 60
            Case 5
                gLogOffTime = 2 * 60 * 60
            Case 6
                gLogOffTime = 4 * 60 * 60
        End Select
        LogOffTimer = 0
    End Sub
    Private Sub ComboBox1_BindingContextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.BindingContextChanged
    End Sub
    Private Sub txtPort_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPort.TextChanged
    End Sub
    ''' <summary>
    ''' Toggles MainForm's status display, using the button caption as the current state and
    ''' flipping it after each call.
    ''' </summary>
    Private Sub btnStatus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStatus.Click
        If btnStatus.Text = "Show Status" Then
            MainForm.ShowStatus()
            btnStatus.Text = "Hide Status"
        Else
            MainForm.HideStatus()
            btnStatus.Text = "Show Status"
        End If
    End Sub
End Class
