Imports System.Drawing
Imports Microsoft.Win32
Imports System.Math
Imports B310CTRL.Module1
Imports System.Management

Partial Public Class frmTabSetup
	Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

	Public Sub New()
		' The base Form constructor runs before InitializeComponent so the form exists before
		' controls are added to it.
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call
		'activate when tab goes live
		tabSetup.Visible = False
	End Sub

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		' Managed components are released only when disposing is True. On the finalizer path they
		' may already have been finalized, so they are left alone.
		If disposing Then
			' components stays Nothing when the designer has created nothing that needs disposal,
			' so it must be tested first.
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		' The base form must be disposed on both paths to release its window handle; skipping it
		' leaks the handle.
		MyBase.Dispose(disposing)
	End Sub
	Friend WithEvents chkGasMix As System.Windows.Forms.CheckBox
	Friend WithEvents chkFoam As System.Windows.Forms.CheckBox
	Friend WithEvents chkpHDO As System.Windows.Forms.CheckBox
	Friend WithEvents chkTMFC As System.Windows.Forms.CheckBox
	Friend WithEvents chkPumps As System.Windows.Forms.CheckBox
	Friend WithEvents lblCalWait As System.Windows.Forms.Label
	Friend WithEvents lblLastRestart As System.Windows.Forms.Label
	Friend WithEvents btnClrRst As System.Windows.Forms.Button
	Friend WithEvents btnTrend As System.Windows.Forms.Button
#End Region


	'Hardware

    'drive types
    Const DRIVE_UNKNOWN As Int32 = 0
    ''' <summary>
    ''' These values follow the Win32 GetDriveType return codes, so a result from that call can be
    ''' compared with them directly. DRIVE_UNKNOWN, 0, is declared just above.
    ''' </summary>
    Const DRIVE_NO_ROOT_DIR As Int32 = 1
    Const DRIVE_REMOVABLE As Int32 = 2
    Const DRIVE_FIXED As Int32 = 3
    Const DRIVE_REMOTE As Int32 = 4
    Const DRIVE_CDROM As Int32 = 5
    Const DRIVE_RAMDISK As Int32 = 6
End Class
