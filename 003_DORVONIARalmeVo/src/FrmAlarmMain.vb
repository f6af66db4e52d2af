' Declares a Windows Forms window with a grid of labels, panels and buttons, and sets up the state
' that drives it. The constructor copies the normal and selected button colours from Globals,
' fixes the alarm-state colours, and sets the index fields to their starting values. It then
' builds the controls and calls InitDisplay. Dispose releases the designer's component container
' before handing off to the base form. Because the class is Partial, its other declarations are
' merged with these fields and controls into one type.
Partial Public Class FrmAlarmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Row count for one display page; it is only used here to seed iNumLps, so changing it changes
    ''' the starting maximum loop count.
    ''' </summary>
    Private Const DISPROWS As Integer = 10
    ''' <summary>
    ''' Cleared as the constructor's final step, so any value InitDisplay gives it is overwritten
    ''' with False.
    ''' </summary>
    Private TimerFlag As Boolean
    ''' <summary>
    ''' Declared As Object, so these fields hold boxed Color values, and code reading them back must
    ''' convert to Color before use.
    ''' </summary>
    Private clrCmdBack, clrCmdFore As Object 'Unselected Button fore/back colors
    Private clrCmdSelBack, clrcmdSelFore As Object 'Selected button foreground/background colors
    ''' <summary>
    ''' Unlike the other colour pairs, these are not taken from Globals; the constructor hard-codes
    ''' red on white.
    ''' </summary>
    Private clrAlmCmdBack, clrAlmCmdFore As Object 'Alarm State background/foreground colors
    ''' <summary>
    ''' Both start at 255 rather than 0, so code that compares them against a real unit or loop
    ''' number sees a value that differs from low indexes.
    ''' </summary>
    Private iUnit, iLoop As Integer


    ''' <summary>
    ''' iLpIdx starts at 0 and iNumLps starts at DISPROWS, so with the constant at 10 the initial
    ''' range is ten loops beginning at index 0.
    ''' </summary>
    Private iLpIdx, iNumLps As Integer 'Loop Index and  Max Number of lps


#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()
        ' The four colours are read from Globals once, at construction, so later changes to
        ' Globals do not reach an already built form.
        clrCmdBack = Globals.clrInnerButtonBack
        clrCmdFore = Globals.clrInnerButtonFore
        clrCmdSelBack = Globals.clrInnerButtonSelBack
        clrcmdSelFore = Globals.clrInnerButtonSelFore

        clrAlmCmdBack = Color.Red
        clrAlmCmdFore = Color.White

        ' 255 is the constructor's starting value for both iUnit and iLoop.
        iUnit = 255
        iLoop = 255
        iLpIdx = 0
        iNumLps = DISPROWS


        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' InitDisplay runs after InitializeComponent, so every control field below already refers
        ' to a created control when it runs. Calling it earlier would leave those fields Nothing.
        InitDisplay()
        TimerFlag = False

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True only on an explicit Dispose call, not during finalization, so the
        ' component container is released only on that path.
        If disposing Then
            ' components can be Nothing when the designer added no container-managed components,
            ' hence the check before calling Dispose.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' Runs whether disposing is True or False, so the base Form always gets to release its own
        ' resources.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The labels follow a pattern of Abs or Dev, then L, H or En, then a numeric suffix or none.
    ''' Renaming one breaks every reference to it by name. WithEvents lets handlers attach with
    ''' Handles clauses.
    ''' </summary>
    Friend WithEvents lblAbsL10 As System.Windows.Forms.Label
    Friend WithEvents lblAbsH10 As System.Windows.Forms.Label
    Friend WithEvents lblAbsH4 As System.Windows.Forms.Label
    Friend WithEvents lblDevL4 As System.Windows.Forms.Label
    Friend WithEvents lblDevH4 As System.Windows.Forms.Label
    Friend WithEvents lblAbsEn10 As System.Windows.Forms.Label
    Friend WithEvents lblDevEn4 As System.Windows.Forms.Label
    Friend WithEvents lblAbsL4 As System.Windows.Forms.Label
    Friend WithEvents lblDevEn5 As System.Windows.Forms.Label
    Friend WithEvents lblDevL10 As System.Windows.Forms.Label
    ''' <summary>
    ''' The form's Windows Forms timer. Its Tick event is raised on the UI thread, so handlers can
    ''' update the labels directly.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents lblLpName As System.Windows.Forms.Label
    ''' <summary>
    ''' The page buttons sit next to the DISPROWS page size and the iLpIdx and iNumLps fields that
    ''' hold the current index and the count.
    ''' </summary>
    Friend WithEvents cmdPageDn As System.Windows.Forms.Button
    Friend WithEvents cmdPageUp As System.Windows.Forms.Button
    Friend WithEvents lblDevH10 As System.Windows.Forms.Label
    Friend WithEvents lblDevEn10 As System.Windows.Forms.Label
    Friend WithEvents lblAbsL9 As System.Windows.Forms.Label
    Friend WithEvents lblDevH5 As System.Windows.Forms.Label
    Friend WithEvents lblAbsH9 As System.Windows.Forms.Label
    Friend WithEvents lblAbsEn9 As System.Windows.Forms.Label
    Friend WithEvents lblDevL5 As System.Windows.Forms.Label
    Friend WithEvents lblAbsEn5 As System.Windows.Forms.Label
    Friend WithEvents lblDevL9 As System.Windows.Forms.Label
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents cmdCAlarm As System.Windows.Forms.Button
    Friend WithEvents lblAbsH5 As System.Windows.Forms.Label
    Friend WithEvents lblAbsL5 As System.Windows.Forms.Label
    Friend WithEvents cmdHAlarm As System.Windows.Forms.Button
    Friend WithEvents lblAbsL As System.Windows.Forms.Label
    Friend WithEvents lblDevH9 As System.Windows.Forms.Label
    Friend WithEvents lblAbsH As System.Windows.Forms.Label
    Friend WithEvents lblAbsEn As System.Windows.Forms.Label
    Friend WithEvents lblDevL As System.Windows.Forms.Label
    Friend WithEvents lblDevH As System.Windows.Forms.Label
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents lblDEvEn As System.Windows.Forms.Label
    Friend WithEvents lblDevEn1 As System.Windows.Forms.Label
    Friend WithEvents lblDevH1 As System.Windows.Forms.Label
    Friend WithEvents lblDevL1 As System.Windows.Forms.Label
    Friend WithEvents lblDEvEn6 As System.Windows.Forms.Label
    Friend WithEvents lblAbsEn1 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblAbsH1 As System.Windows.Forms.Label
    Friend WithEvents lblDevEn9 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lblAbsL1 As System.Windows.Forms.Label
    Friend WithEvents cmdUp As System.Windows.Forms.Button
    Friend WithEvents lblDevEn2 As System.Windows.Forms.Label
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents cmdDown As System.Windows.Forms.Button
    Friend WithEvents lblDevH2 As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents lblDevL2 As System.Windows.Forms.Label
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents lblAbsEn2 As System.Windows.Forms.Label
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents lblAbsH2 As System.Windows.Forms.Label
    Friend WithEvents lblAbsL8 As System.Windows.Forms.Label
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents lblAbsL2 As System.Windows.Forms.Label
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents lblDevEn3 As System.Windows.Forms.Label
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents lblDevH3 As System.Windows.Forms.Label
    Friend WithEvents Panel9 As System.Windows.Forms.Panel
    Friend WithEvents lblDevL3 As System.Windows.Forms.Label
    Friend WithEvents Panel10 As System.Windows.Forms.Panel
    Friend WithEvents lblAbsEn3 As System.Windows.Forms.Label
    Friend WithEvents Panel11 As System.Windows.Forms.Panel
    Friend WithEvents lblAbsH3 As System.Windows.Forms.Label
    Friend WithEvents lblAbsH8 As System.Windows.Forms.Label
    Friend WithEvents Panel12 As System.Windows.Forms.Panel
    Friend WithEvents lblAbsL3 As System.Windows.Forms.Label
    Friend WithEvents Panel13 As System.Windows.Forms.Panel
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents lblAbsEn8 As System.Windows.Forms.Label
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents lblDevL8 As System.Windows.Forms.Label
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents lblDevH8 As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents lblDevEn8 As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents lblAbsL7 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents lblAbsH7 As System.Windows.Forms.Label
    Friend WithEvents lblAbsEn7 As System.Windows.Forms.Label
    Friend WithEvents lblDevL7 As System.Windows.Forms.Label
    Friend WithEvents lblDevH7 As System.Windows.Forms.Label
    Friend WithEvents lblDevEn7 As System.Windows.Forms.Label
    Friend WithEvents lblAbsL6 As System.Windows.Forms.Label
    Friend WithEvents lblAbsH6 As System.Windows.Forms.Label
    Friend WithEvents lblAbsEn6 As System.Windows.Forms.Label
    Friend WithEvents lblDevL6 As System.Windows.Forms.Label
    Friend WithEvents lblDevH6 As System.Windows.Forms.Label
    ''' <summary>
    ''' Declared WithEvents like the other buttons, so a click handler can bind to it with a Handles
    ''' clause.
    ''' </summary>
    Friend WithEvents cmdAckAll As System.Windows.Forms.Button
    Friend WithEvents lblAbsEn4 As System.Windows.Forms.Label
#End Region

End Class
