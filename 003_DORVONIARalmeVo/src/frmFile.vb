' A file dialog that lists recipe files (.rp3) or spreadsheet files (.xls) in one directory, lets
' the user pick or type a name, and on OK loads a configuration for the current unit, saves it, or
' builds an .xls target path. The caller sets Mode and DirectoryName and passes a TextBox through
' FillTextbox before showing the form, because Load, FillLst and the OK handler all read those.
' Load lays out the controls, lists the drives and, except in spreadsheet mode, lists the files.
' Picking a drive refills the file list. The shared sPath field carries the listed directory into
' LoadFile, SaveFile and the spreadsheet path. After OK, the chosen name and directory are written
' back into the caller's TextBox.
Option Strict Off
Option Explicit On
Imports System.IO

Public Class frmFile

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Drive-type codes compared against the result of GetDriveType. Only DRIVE_REMOVABLE and
    ''' DRIVE_FIXED are tested in this class.
    ''' </summary>
    Private Const DRIVE_UNKNOWN = 0
    Private Const DRIVE_NO_ROOT_DIR = 1
    Private Const DRIVE_REMOVABLE = 2
    Private Const DRIVE_FIXED = 3
    Private Const DRIVE_REMOTE = 4
    Private Const DRIVE_CDROM = 5
    Private Const DRIVE_RAMDISK = 6

    ''' <summary>
    ''' Mode values: load a file, save one, or export to a spreadsheet (.xls) file.
    ''' </summary>
    Public Const MODE_LOAD As Integer = 0
    Public Const MODE_SAVE As Integer = 1
    Public Const MODE_SAVE_XL As Integer = 2

    ''' <summary>
    ''' Button colours are taken from the shared inner-button settings when the form object is
    ''' created. FillControls then applies them to OK and Cancel.
    ''' </summary>
    Dim clrCmdBack As Object = clrInnerButtonBack
    Dim clrCmdFore As Object = clrInnerButtonFore
    Dim clrCmdSelBack As Object = clrInnerButtonSelBack
    Dim clrcmdSelFore As Object = clrInnerButtonSelFore

    ''' <summary>
    ''' Starting directory from the caller. FillLst appends the wildcard directly to it, so it must
    ''' end with a separator: "C:\Recipes\" gives the pattern "C:\Recipes\*.rp3".
    ''' </summary>
    Private s_Dir As String = ""
    Private i_Mode As Integer = MODE_LOAD
    Private prgbar As ProgressBar
    Private m_txt As TextBox
    ''' <summary>
    ''' Directory currently listed. FillLst and drive selection set it, and it is prefixed to the
    ''' typed name in LoadFile, SaveFile and the spreadsheet path. OK also returns it through the
    ''' caller's TextBox Tag.
    ''' </summary>
    Private sPath As String
    ''' <summary>
    ''' Extension that SaveFile appends when the typed name does not contain it.
    ''' </summary>
    Private sExt As String = ".rp3"
    ''' <summary>
    ''' Full .xls path built by OK in spreadsheet mode, which the caller reads back through TempFile
    ''' once the dialog has closed.
    ''' </summary>
    Private sTempFile As String

    ''' <summary>
    ''' Untyped property. The setter converts with CInt, so a non-numeric value throws. Set it
    ''' before the form loads, because Load, FillControls, FillDrives and Activated all branch on
    ''' i_Mode.
    ''' </summary>
    Public Property Mode()
        Get
            Return i_Mode
        End Get
        Set(ByVal Value)
            i_Mode = CInt(Value)

        End Set
    End Property

    ''' <summary>
    ''' In load and save modes this is the first directory listed, and FillLst copies it into sPath.
    ''' In spreadsheet mode it is never listed, so sPath stays empty until a drive is picked, and
    ''' until then OK refuses to continue.
    ''' </summary>
    Public Property DirectoryName()
        Get
            Return s_Dir
        End Get
        Set(ByVal Value)
            s_Dir = CStr(Value)

        End Set
    End Property

    Public Property TempFile() As String
        Get
            Return sTempFile
        End Get
        Set(ByVal Value As String)
            sTempFile = Value
        End Set
    End Property

    ''' <summary>
    ''' Keeps a reference to the caller's TextBox. FillLst reads its Text to preselect an entry, and
    ''' cmdOK_Click writes the name and directory back into it, so call this before showing the
    ''' form.
    ''' </summary>
    Public Sub FillTextbox(ByVal txt As TextBox)

        Try
            m_txt = txt

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:File-FillTextBox")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)

        Finally

        End Try

    End Sub

    Private Sub frmFile_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            Me.BackColor = clrFormBack
            ProgressBar1.BackColor = clrFormBack

            ' The panel is sized 20 pixels smaller than the form before FillControls runs, because
            ' the ProgressBar width there is derived from pnlFile.Width.
            PositionDialog(Me)
            pnlFile.Width = Me.Width - 20
            pnlFile.Height = Me.Height - 20
            pnlFile.Top = 5
            pnlFile.Left = 5
            pnlFile.BorderStyle = BorderStyle.Fixed3D

            FillControls()
            FillDrives()

            ' In spreadsheet mode the file list stays empty until a drive is chosen. That choice
            ' calls FillLst through lstDrives_SelectedIndexChanged.
            If i_Mode <> MODE_SAVE_XL Then
                FillLst(s_Dir)
            End If

            ' Switched off again in frmFile_Closing.
            Timer1.Enabled = True

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:File-Load")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)

        Finally

        End Try


    End Sub

    ''' <summary>
    ''' Rebuilds the file list with the Dir function. The first call with a pattern returns the
    ''' first match, each later Dir() with no argument returns the next one, and an empty string
    ''' ends the walk. Example: for "E:\" in load mode, the list gets "None" followed by one entry
    ''' per file matching "E:\*.rp3". Errors in the walk are only logged, so the preselection and
    ''' focus steps after the Try still run.
    ''' </summary>
    Private Sub FillLst(ByVal sDir As String)
        Dim bFoundFile As Boolean = True
        Dim sFile As String = ""
        Dim sSearch As String = ""

        Try

            lstFilename.Items.Clear()

            sPath = sDir 'save for future reference

            ' if the mode is load or save the set the extension to .rp3
            If Mode < MODE_SAVE_XL Then
                sSearch = sDir & "*" & ".rp3"

            ElseIf Mode = MODE_SAVE_XL Then
                sSearch = sDir & "*" & ".xls" 'set extension to .xls

            End If

            ' if loading or saving recipes display the .rp3 file name with 
            ' the none is for the star stop file
            If i_Mode <> MODE_SAVE_XL Then
                lstFilename.Items.Add("None")
            End If

                Try
                    ' get the first file name meeting the criteria
                    sFile = Dir(sSearch)

                    If Len(sFile) = 0 Then
                        bFoundFile = False
                    Else

                        lstFilename.Items.Add(sFile)
                    End If

                    While bFoundFile
                        sFile = Dir()

                        If Len(sFile) = 0 Then
                            bFoundFile = False
                        Else
                            lstFilename.Items.Add(sFile)
                        End If

                    End While

                Catch ex As Exception
                    If Not EvLogger Is Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)

                End Try

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ERROR:Directory")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)

        End Try

        ' select the filename in the filename textbox
        If m_txt.Text <> "" Then
            ' FindString matches by prefix and returns -1 when nothing matches, which clears the
            ' selection. A match fires lstFilename_SelectedIndexChanged and copies the full entry
            ' into txtFilename.
            lstFilename.SelectedIndex = lstFilename.FindString(m_txt.Text)
        End If

        ' set focus to the OK button so that the user can pop-up
        ' the keyboard from the finename textbox if they wish
        cmdOK.Focus()

    End Sub

    ''' <summary>
    ''' Places each control in absolute pixels relative to the one above or to its left. For
    ''' example, txtFilename.Left is 10 + 200 + 10 = 220, and cmdOK.Left is 220 + 300 + 20 = 540.
    ''' </summary>
    Private Sub FillControls()

        Try

            lblFilename.Width = 200
            lblFilename.Height = 30
            lblFilename.Top = 10
            lblFilename.Left = 10
            lblFilename.Font = s16Font
            lblFilename.BorderStyle = BorderStyle.Fixed3D
            lblFilename.TextAlign = ContentAlignment.MiddleCenter
            lblFilename.Text = RM.Rs("FNAME")

            txtFilename.Width = 300
            txtFilename.Height = 30
            txtFilename.Top = 10
            txtFilename.Left = lblFilename.Left + lblFilename.Width + 10
            txtFilename.TextAlign = HorizontalAlignment.Center
            txtFilename.Font = s16Font
            txtFilename.Text = ""

            lstFilename.Width = txtFilename.Width
            lstFilename.Height = 360
            ' Puts the list just under the name box: 10 + 30 + 10 = 50.
            lstFilename.Top = txtFilename.Top + txtFilename.Height + 10
            lstFilename.Left = txtFilename.Left
            lstFilename.Font = s16Font

            lblFiles.Width = 200
            lblFiles.Height = 30
            lblFiles.Top = lstFilename.Top
            lblFiles.Left = 10
            lblFiles.Font = s16Font
            lblFiles.BorderStyle = BorderStyle.Fixed3D
            lblFiles.TextAlign = ContentAlignment.MiddleCenter
            lblFiles.Text = RM.Rs("FILE")

            lblDrives.Width = 100
            lblDrives.Height = 30
            lblDrives.Top = lblDrives.Top + lblDrives.Height + 10
            lblDrives.Left = 10
            lblDrives.Font = s16Font
            lblDrives.BorderStyle = BorderStyle.Fixed3D
            lblDrives.TextAlign = ContentAlignment.MiddleCenter
            lblDrives.Text = RM.Rs("DRVS")
            ' The drive label and list are made visible only in spreadsheet mode. In the other
            ' modes they keep the visibility set in the designer.
            If i_Mode = MODE_SAVE_XL Then
                lblDrives.Visible = True
            End If

            lstDrives.Width = 60
            lstDrives.Height = 100
            lstDrives.Top = lblDrives.Top
            lstDrives.Left = lblDrives.Left + lblDrives.Width + 10
            lstDrives.Font = s16Font
            If i_Mode = MODE_SAVE_XL Then
                lstDrives.Visible = True ' reversed for later 8/8/97
            End If

            cmdOK.Left = txtFilename.Left + txtFilename.Width + 20
            cmdOK.Height = 50
            cmdOK.Top = lblFilename.Top
            cmdOK.Width = 160
            cmdOK.TextAlign = ContentAlignment.MiddleCenter
            cmdOK.Font = s16Font
            cmdOK.BackColor = clrCmdBack
            cmdOK.ForeColor = clrCmdFore
            cmdOK.Text = RM.Rs("OK")

            cmdCancel.Left = cmdOK.Left
            cmdCancel.Height = 50
            cmdCancel.Top = cmdOK.Top + cmdOK.Height + 20
            cmdCancel.Width = 160
            cmdCancel.TextAlign = ContentAlignment.MiddleCenter
            cmdCancel.Font = s16Font
            cmdCancel.BackColor = clrCmdBack
            cmdCancel.ForeColor = clrCmdFore
            cmdCancel.Text = RM.Rs("CLOSE")

            ' With Step 2 across 0 to 100, fifty PerformStep calls fill the bar. LoadFile steps it
            ' once before and once after the config load and once per loop.
            ProgressBar1.Left = 50
            ProgressBar1.Width = pnlFile.Width - 100
            ProgressBar1.Top = lstFilename.Top + lstFilename.Height + 10
            ProgressBar1.Height = 25
            ProgressBar1.Minimum = 0
            ProgressBar1.Maximum = 100
            ProgressBar1.Step = 2
            ProgressBar1.Value = 0

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:File-FillControls")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)

        Finally

        End Try

    End Sub

    Private Sub pnlFile_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlFile.Paint

    End Sub

    ''' <summary>
    ''' Closes without touching the caller's TextBox or TempFile, so the caller keeps its earlier
    ''' values.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        Try

            Me.Close()

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:File-cmdCancel")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)

        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Copies the selected entry, including "None", into the name box that OK reads.
    ''' </summary>
    Private Sub lstFilename_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFilename.SelectedIndexChanged


        Try

            ' Clearing the list for another drive leaves no entry selected (-1): nothing to copy.
            If lstFilename.SelectedIndex < 0 Then Exit Sub
            txtFilename.Text = CStr(lstFilename.Items(lstFilename.SelectedIndex))

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:File-lstFilenameChg")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)

        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Runs on Shown and on every Activated. Every mode other than MODE_LOAD, spreadsheet mode
    ''' included, gets the save caption.
    ''' </summary>
    Private Sub frmFile_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated, MyBase.Shown

        Try

            ' adjust the button text depending on loading or saving and/or xl
            If i_Mode = MODE_LOAD Then
                cmdOK.Text = RM.Rs("LD")
            Else
                cmdOK.Text = RM.Rs("SAV")
            End If

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:File-Activate")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)

        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Collects the roots of removable drives into one string separated by CR/LF, such as "E:\"
    ''' &amp; vbCrLf &amp; "F:\" &amp; vbCrLf.
    ''' </summary>
    Private Sub cmdRemDrive_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim sTemp As String
        Dim sDrives As String

        Try

            Dim sDirs() As String = System.IO.Directory.GetLogicalDrives()

            For Each sTemp In sDirs

                If GetDriveType(sTemp) = DRIVE_REMOVABLE Then
                    sDrives = sDrives & sTemp & vbCrLf
                End If

            Next

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:File-cmdRemoveDrive")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)

        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Queries the drive type of five fixed roots. Each result overwrites i.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim i As Integer

        i = GetDriveType("C:\")
        i = GetDriveType("D:\")
        i = GetDriveType("E:\")
        i = GetDriveType("Z:\")
        i = GetDriveType("J:\")

    End Sub

    ''' <summary>
    ''' Lists drive roots from GetLogicalDrives, filtered by mode. Load and save modes show
    ''' removable and fixed drives. Spreadsheet mode shows only removable drives other than A:\, C:\
    ''' and D:\. A root equal to sPath is selected, which raises lstDrives_SelectedIndexChanged and
    ''' relists files from it.
    ''' </summary>
    Private Sub FillDrives()
        Dim sdrive As String

        Try

            Dim sDirs() As String = System.IO.Directory.GetLogicalDrives()
            lstDrives.Items.Clear()

            ' enumerate through the drives 
            For Each sdrive In sDirs

                ' VB's Or and And evaluate both operands, so GetDriveType is called twice for each
                ' drive whatever the first test returns.
                If (GetDriveType(sdrive) = DRIVE_REMOVABLE) Or (i_Mode < MODE_SAVE_XL And GetDriveType(sdrive) = DRIVE_FIXED) Then
                    ' skip the floppy and the HD when in xl mode
                    If i_Mode <> MODE_SAVE_XL Or (sdrive <> "C:\" And sdrive <> "D:\" And sdrive <> "A:\") Then
                        lstDrives.Items.Add(sdrive)
                        ' Roots come back in the form "E:\", so this matches only when sPath is
                        ' exactly a drive root.
                        If sdrive = sPath Then
                            lstDrives.SelectedIndex = lstDrives.Items.IndexOf(sdrive)
                        End If
                    End If
                End If
            Next

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:File-FillDrives")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)

        Finally

        End Try
    End Sub

    ''' <summary>
    ''' A root such as "F:\" becomes the listed directory. FillLst lists F:\*.rp3 or F:\*.xls and
    ''' sets sPath, and the next line assigns the same value again.
    ''' </summary>
    Private Sub lstDrives_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstDrives.SelectedIndexChanged
        Dim sDrive As String

        Try

            sDrive = CStr(lstDrives.Items(lstDrives.SelectedIndex))
            FillLst(sDrive)
            sPath = sDrive

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:File-lstDrivesChg")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)

        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Acts according to the mode, then writes the typed name into the caller's TextBox and sPath
    ''' into its Tag. Load and save leave the dialog open. Spreadsheet mode checks the input, stores
    ''' the .xls path in sTempFile and closes the form.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        Dim iIndex As Integer

        Try
            ' on OK pressed get the file name and put into txt save the direcory path
            If i_Mode = MODE_LOAD Then

                ' turn off error checking on the clrButtons
                MainForm.Timer1.Enabled = False
                ' LoadFile catches its own errors, so the main timer is re-enabled and the recipe
                ' name is recorded for the unit even when the load fails.
                LoadFile() ' load the file 
                MainForm.Timer1.Enabled = True
                UnitIni(UnitNumber).RecipeFile = txtFilename.Text

            ElseIf i_Mode = MODE_SAVE Then

                SaveFile() ' save the file
                UnitIni(UnitNumber).RecipeFile = txtFilename.Text

            ElseIf i_Mode = MODE_SAVE_XL Then
                Dim sTempName As String

                'get the path and file name
                'set extension to .xls
                If sPath = "" Then
                    MsgBox("You must select a drive letter.")
                    Exit Sub
                End If
                ' InStr is 1-based. A result of 0 means there is no dot, and 1 means the name
                ' starts with a dot, as ".xls" does. That name is rejected because it has nothing
                ' before the extension.
                iIndex = InStr(txtFilename.Text, ".")                               'look for extension
                If iIndex = 1 Or txtFilename.Text = "" Then                         'must have a file name
                    MsgBox(" You must specify a file name.")
                    Exit Sub
                End If
                sTempName = sPath & txtFilename.Text                                'combine drive path and file name
                ' The dot search runs over the whole combined path, so the first dot anywhere
                ' marks the start of the extension. Example: "E:\" with "report" gives
                ' "E:\report.xls". "E:\" with "report.csv" is cut to "E:\report." and then "xls"
                ' is appended.
                iIndex = InStr(sTempName, ".")                                      'look for extension
                If iIndex = 0 Then
                    sTempName = sTempName & ".xls"
                Else
                    sTempName = Mid(sTempName, 1, iIndex) & "xls"                   'make xl style extension
                End If
                'name file properly for later tests
                sTempFile = sTempName
                ' Close does not end this method, so the write-back to the caller's TextBox below
                ' still runs in this mode.
                Me.Close()
            End If

            ' set the filename textbox
            m_txt.Text = txtFilename.Text
            ' save the path in the tag property for later reference
            m_txt.Tag = sPath

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:File-OK")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)

        Finally

        End Try
    End Sub

    Private Sub txtFilename_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFilename.TextChanged


    End Sub

    ''' <summary>
    ''' Shows frmkbd modally after handing it txtFilename and its current text, and disposes it once
    ''' ShowDialog returns.
    ''' </summary>
    Private Sub txtFilename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFilename.Click
        Dim frm As frmkbd

        Try
            frm = New frmkbd
            frm.Visible = False
            frm.SetMasterCtl(Me.txtFilename)
            frm.SetExistingValue("Filename", Me.txtFilename.Text)
            frm.ShowDialog()
            frm.Dispose()

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:File-txtFilenameChg")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)

        Finally

        End Try

    End Sub

    Private Sub frmFile_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            Timer1.Enabled = False

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:File-Closing")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)

        Finally

        End Try


    End Sub

    ''' <summary>
    ''' Loads sPath plus the typed name into UnitNumber, then steps through loop indexes 0 to
    ''' NUM_LOOPS - 2. If NUM_LOOPS were 10, that would be indexes 0 to 8. When bHasHdw is set, each
    ''' loop object from objController(0) is copied into row 0 of goLoops and SendFileDBtoDLL is
    ''' called for it. The bar steps once per index whether or not hardware is present. bNewCfgUnit
    ''' holds UnitNumber throughout, and it is reset inside the Try, so the reset happens only when
    ''' every step completes.
    ''' </summary>
    Private Sub LoadFile()
        Dim sFile As String = ""
        Dim sName As String = ""
        Dim i As Integer = 0


        Try

            ' set the global that denotes which unit number is being initialized loading
            ' config files is exit or data and better not run the control timer
            bNewCfgUnit = UnitNumber
            ' Unlike SaveFile, this adds no extension, so the typed name must already carry it.
            ' Names picked from the list do.
            sFile = sPath & txtFilename.Text
            ProgressBar1.Value = 0
            ProgressBar1.PerformStep()

            ' load the config file 
            LoadConfigFile(sFile, UnitNumber, ProgressBar1)

            ProgressBar1.PerformStep()

            ' load the dll unitinis from the lead Controllers file unitinis
            ' for the given unit
            While (i < B310CTRL.clsB310Controller.NUM_LOOPS - 1)
                If bHasHdw Then
                    goLoops(0, i) = objController(0).Loops(i)
                    SendFileDBtoDLL(0, i)
                End If
                ProgressBar1.PerformStep()
                i = i + 1
            End While

            ' Setting 100 and then 0 leaves the bar empty for the next load.
            ProgressBar1.Value = 100
            ProgressBar1.Value = 0
            ' set the global back to default that denotes which unit number is being initialized loading
            ' config files 
            bNewCfgUnit = 255

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:File-LoadFile")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)

        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Builds the target from sPath and the typed name and hands it to SaveConfigFile together with
    ''' the progress bar.
    ''' </summary>
    Private Sub SaveFile()
        Dim sName As String
        Dim sTemp As String = ""
        Dim i As Integer

        Try

            sTemp = txtFilename.Text
            i = 0

            ' CompareMethod.Text makes the search case-insensitive and it matches anywhere in the
            ' name. So "Mix.RP3" is kept as typed, while "Mix" becomes sPath & "Mix.rp3".
            i = InStr(sTemp, sExt, CompareMethod.Text) 'rp3

            If i <> 0 Then
                sName = sPath & txtFilename.Text
            Else
                sName = sPath & txtFilename.Text & sExt
            End If

            SaveConfigFile(sName, UnitNumber, ProgressBar1)

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:File-SaveFile")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)

        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Fires while the dialog is open, between Load and Closing. Its Try contains no work.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        Try

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, MsgBoxStyle.Critical, "ERROR:File-Timer1")
            If Not EvLogger Is Nothing Then EvLogger.LogEvent(B310CTRL.clsQUAVOVEXEventLogger.LogType.ERR, B310CTRL.clsQUAVOVEXEventLogger.LogTargets.FILE, ex.Message & ex.StackTrace)

        Finally

        End Try
    End Sub

End Class
