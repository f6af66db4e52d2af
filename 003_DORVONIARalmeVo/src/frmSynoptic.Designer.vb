Partial Public Class frmSynoptic
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents picSynoptic As System.Windows.Forms.PictureBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents SynDisplay2 As Global.DORVONIA.SynDisplay
    Friend WithEvents SynDisplay3 As Global.DORVONIA.SynDisplay
    Friend WithEvents SynDisplay4 As Global.DORVONIA.SynDisplay
    Friend WithEvents SynDisplay5 As Global.DORVONIA.SynDisplay
    Friend WithEvents SynDisplay6 As Global.DORVONIA.SynDisplay
    Friend WithEvents SynDisplay7 As Global.DORVONIA.SynDisplay
    Friend WithEvents SynDisplay8 As Global.DORVONIA.SynDisplay
    Friend WithEvents SynDisplay9 As Global.DORVONIA.SynDisplay
    Friend WithEvents SynDisplay10 As Global.DORVONIA.SynDisplay
    Friend WithEvents SynDisplay11 As Global.DORVONIA.SynDisplay
    Friend WithEvents SynDisplay12 As Global.DORVONIA.SynDisplay
    Friend WithEvents SynDisplay13 As Global.DORVONIA.SynDisplay
    Friend WithEvents SynDisplay14 As Global.DORVONIA.SynDisplay
    Friend WithEvents SynDisplay15 As Global.DORVONIA.SynDisplay
    Friend WithEvents SynDisplay16 As Global.DORVONIA.SynDisplay
    Friend WithEvents picMotor As System.Windows.Forms.PictureBox
    Friend WithEvents picP1 As System.Windows.Forms.PictureBox
    Friend WithEvents SynDisplay1 As Global.DORVONIA.SynDisplay
    Friend WithEvents picP2 As System.Windows.Forms.PictureBox
    Friend WithEvents picP3 As System.Windows.Forms.PictureBox
    Friend WithEvents SynValve1 As Global.DORVONIA.SynValve
    Friend WithEvents SynValve2 As Global.DORVONIA.SynValve
    Friend WithEvents SynValve3 As Global.DORVONIA.SynValve
    Friend WithEvents picSpargeTrap As System.Windows.Forms.PictureBox
    Friend WithEvents picExhTrap As System.Windows.Forms.PictureBox
    Friend WithEvents SynValve4 As Global.DORVONIA.SynValve
    Friend WithEvents SynValve5 As Global.DORVONIA.SynValve
    Friend WithEvents SynValve6 As Global.DORVONIA.SynValve
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblHtrR As System.Windows.Forms.Label
    Friend WithEvents lblHtrL As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblLv1 As System.Windows.Forms.Label
    Friend WithEvents lblLv2 As System.Windows.Forms.Label
    Friend WithEvents lblLv3 As System.Windows.Forms.Label
    Friend WithEvents picAn1 As System.Windows.Forms.PictureBox
    Friend WithEvents picAN2 As System.Windows.Forms.PictureBox
    Friend WithEvents lblSparge As System.Windows.Forms.Label
    Friend WithEvents picVCool As System.Windows.Forms.PictureBox
    Friend WithEvents picVHeat As System.Windows.Forms.PictureBox
    Friend WithEvents pic3Way As System.Windows.Forms.PictureBox
    Friend WithEvents lblB310Htr As System.Windows.Forms.Label
    Friend WithEvents picCircPump As System.Windows.Forms.PictureBox
    Friend WithEvents picAN3 As System.Windows.Forms.PictureBox
    Friend WithEvents picAN4 As System.Windows.Forms.PictureBox
    Friend WithEvents picTMFCAir As System.Windows.Forms.PictureBox
    Friend WithEvents picTMFCO2 As System.Windows.Forms.PictureBox
    Friend WithEvents picTMFCN2 As System.Windows.Forms.PictureBox
    Friend WithEvents picTMFCCO2 As System.Windows.Forms.PictureBox
    Friend WithEvents picTMFCGasFlo As System.Windows.Forms.PictureBox
    Friend WithEvents lblCPump As System.Windows.Forms.Label
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSynoptic))
        Me.picSynoptic = New System.Windows.Forms.PictureBox
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SynDisplay2 = New Global.DORVONIA.SynDisplay
        Me.SynDisplay3 = New Global.DORVONIA.SynDisplay
        Me.SynDisplay4 = New Global.DORVONIA.SynDisplay
        Me.SynDisplay5 = New Global.DORVONIA.SynDisplay
        Me.SynDisplay6 = New Global.DORVONIA.SynDisplay
        Me.SynDisplay7 = New Global.DORVONIA.SynDisplay
        Me.SynDisplay8 = New Global.DORVONIA.SynDisplay
        Me.SynDisplay9 = New Global.DORVONIA.SynDisplay
        Me.SynDisplay10 = New Global.DORVONIA.SynDisplay
        Me.SynDisplay11 = New Global.DORVONIA.SynDisplay
        Me.SynDisplay12 = New Global.DORVONIA.SynDisplay
        Me.SynDisplay13 = New Global.DORVONIA.SynDisplay
        Me.SynDisplay14 = New Global.DORVONIA.SynDisplay
        Me.SynDisplay15 = New Global.DORVONIA.SynDisplay
        Me.SynDisplay16 = New Global.DORVONIA.SynDisplay
        Me.picMotor = New System.Windows.Forms.PictureBox
        Me.picP1 = New System.Windows.Forms.PictureBox
        Me.picP2 = New System.Windows.Forms.PictureBox
        Me.picP3 = New System.Windows.Forms.PictureBox
        Me.SynDisplay1 = New Global.DORVONIA.SynDisplay
        Me.SynValve1 = New Global.DORVONIA.SynValve
        Me.SynValve2 = New Global.DORVONIA.SynValve
        Me.SynValve3 = New Global.DORVONIA.SynValve
        Me.picSpargeTrap = New System.Windows.Forms.PictureBox
        Me.picExhTrap = New System.Windows.Forms.PictureBox
        Me.SynValve4 = New Global.DORVONIA.SynValve
        Me.SynValve5 = New Global.DORVONIA.SynValve
        Me.SynValve6 = New Global.DORVONIA.SynValve
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblHtrR = New System.Windows.Forms.Label
        Me.lblHtrL = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblLv1 = New System.Windows.Forms.Label
        Me.lblLv2 = New System.Windows.Forms.Label
        Me.lblLv3 = New System.Windows.Forms.Label
        Me.picAn1 = New System.Windows.Forms.PictureBox
        Me.picAN2 = New System.Windows.Forms.PictureBox
        Me.lblSparge = New System.Windows.Forms.Label
        Me.picVCool = New System.Windows.Forms.PictureBox
        Me.picVHeat = New System.Windows.Forms.PictureBox
        Me.pic3Way = New System.Windows.Forms.PictureBox
        Me.lblB310Htr = New System.Windows.Forms.Label
        Me.picCircPump = New System.Windows.Forms.PictureBox
        Me.picAN3 = New System.Windows.Forms.PictureBox
        Me.picAN4 = New System.Windows.Forms.PictureBox
        Me.lblCPump = New System.Windows.Forms.Label
        Me.picTMFCAir = New System.Windows.Forms.PictureBox
        Me.picTMFCO2 = New System.Windows.Forms.PictureBox
        Me.picTMFCN2 = New System.Windows.Forms.PictureBox
        Me.picTMFCCO2 = New System.Windows.Forms.PictureBox
        Me.picTMFCGasFlo = New System.Windows.Forms.PictureBox
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'picSynoptic
        '
        Me.picSynoptic.Image = CType(resources.GetObject("picSynoptic.Image"), System.Drawing.Image)
        Me.picSynoptic.Location = New System.Drawing.Point(278, 182)
        Me.picSynoptic.Name = "picSynoptic"
        Me.picSynoptic.Size = New System.Drawing.Size(224, 254)
        Me.picSynoptic.TabIndex = 0
        Me.picSynoptic.TabStop = False
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'SynDisplay2
        '
        Me.SynDisplay2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SynDisplay2.Location = New System.Drawing.Point(8, 98)
        Me.SynDisplay2.LpName = "LoopName"
        Me.SynDisplay2.LpNum = -1
        Me.SynDisplay2.Mode = 0
        Me.SynDisplay2.Name = "SynDisplay2"
        Me.SynDisplay2.OU = "0.00"
        Me.SynDisplay2.PV = "0.00"
        Me.SynDisplay2.Size = New System.Drawing.Size(84, 52)
        Me.SynDisplay2.SP = "0.00"
        Me.SynDisplay2.Style = 0
        Me.SynDisplay2.TabIndex = 2
        Me.SynDisplay2.Tag = "O2"
        Me.SynDisplay2.Unit = -1
        '
        'SynDisplay3
        '
        Me.SynDisplay3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SynDisplay3.Location = New System.Drawing.Point(8, 174)
        Me.SynDisplay3.LpName = "LoopName"
        Me.SynDisplay3.LpNum = -1
        Me.SynDisplay3.Mode = 0
        Me.SynDisplay3.Name = "SynDisplay3"
        Me.SynDisplay3.OU = "0.00"
        Me.SynDisplay3.PV = "0.00"
        Me.SynDisplay3.Size = New System.Drawing.Size(84, 52)
        Me.SynDisplay3.SP = "0.00"
        Me.SynDisplay3.Style = 0
        Me.SynDisplay3.TabIndex = 3
        Me.SynDisplay3.Tag = "N2"
        Me.SynDisplay3.Unit = -1
        '
        'SynDisplay4
        '
        Me.SynDisplay4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SynDisplay4.Location = New System.Drawing.Point(8, 250)
        Me.SynDisplay4.LpName = "LoopName"
        Me.SynDisplay4.LpNum = -1
        Me.SynDisplay4.Mode = 0
        Me.SynDisplay4.Name = "SynDisplay4"
        Me.SynDisplay4.OU = "0.00"
        Me.SynDisplay4.PV = "0.00"
        Me.SynDisplay4.Size = New System.Drawing.Size(84, 52)
        Me.SynDisplay4.SP = "0.00"
        Me.SynDisplay4.Style = 0
        Me.SynDisplay4.TabIndex = 4
        Me.SynDisplay4.Tag = "CO2"
        Me.SynDisplay4.Unit = -1
        '
        'SynDisplay5
        '
        Me.SynDisplay5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SynDisplay5.Location = New System.Drawing.Point(169, 98)
        Me.SynDisplay5.LpName = "LoopName"
        Me.SynDisplay5.LpNum = -1
        Me.SynDisplay5.Mode = 0
        Me.SynDisplay5.Name = "SynDisplay5"
        Me.SynDisplay5.OU = "0.00"
        Me.SynDisplay5.PV = "0.00"
        Me.SynDisplay5.Size = New System.Drawing.Size(84, 52)
        Me.SynDisplay5.SP = "0.00"
        Me.SynDisplay5.Style = 0
        Me.SynDisplay5.TabIndex = 5
        Me.SynDisplay5.Tag = "GasFlo"
        Me.SynDisplay5.Unit = -1
        '
        'SynDisplay6
        '
        Me.SynDisplay6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SynDisplay6.Location = New System.Drawing.Point(169, 36)
        Me.SynDisplay6.LpName = "LoopName"
        Me.SynDisplay6.LpNum = -1
        Me.SynDisplay6.Mode = 0
        Me.SynDisplay6.Name = "SynDisplay6"
        Me.SynDisplay6.OU = "0.00"
        Me.SynDisplay6.PV = "0.00"
        Me.SynDisplay6.Size = New System.Drawing.Size(84, 52)
        Me.SynDisplay6.SP = "0.00"
        Me.SynDisplay6.Style = 0
        Me.SynDisplay6.TabIndex = 6
        Me.SynDisplay6.Tag = "Temp"
        Me.SynDisplay6.Unit = -1
        '
        'SynDisplay7
        '
        Me.SynDisplay7.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SynDisplay7.Location = New System.Drawing.Point(344, 8)
        Me.SynDisplay7.LpName = "LoopName"
        Me.SynDisplay7.LpNum = -1
        Me.SynDisplay7.Mode = 0
        Me.SynDisplay7.Name = "SynDisplay7"
        Me.SynDisplay7.OU = "0.00"
        Me.SynDisplay7.PV = "0.00"
        Me.SynDisplay7.Size = New System.Drawing.Size(84, 52)
        Me.SynDisplay7.SP = "0.00"
        Me.SynDisplay7.Style = 0
        Me.SynDisplay7.TabIndex = 7
        Me.SynDisplay7.Tag = "Agit"
        Me.SynDisplay7.Unit = -1
        '
        'SynDisplay8
        '
        Me.SynDisplay8.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SynDisplay8.Location = New System.Drawing.Point(592, 10)
        Me.SynDisplay8.LpName = "LoopName"
        Me.SynDisplay8.LpNum = -1
        Me.SynDisplay8.Mode = 0
        Me.SynDisplay8.Name = "SynDisplay8"
        Me.SynDisplay8.OU = "0.00"
        Me.SynDisplay8.PV = "0.00"
        Me.SynDisplay8.Size = New System.Drawing.Size(84, 52)
        Me.SynDisplay8.SP = "0.00"
        Me.SynDisplay8.Style = 0
        Me.SynDisplay8.TabIndex = 8
        Me.SynDisplay8.Tag = "pH-1"
        Me.SynDisplay8.Unit = -1
        '
        'SynDisplay9
        '
        Me.SynDisplay9.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SynDisplay9.Location = New System.Drawing.Point(688, 10)
        Me.SynDisplay9.LpName = "LoopName"
        Me.SynDisplay9.LpNum = -1
        Me.SynDisplay9.Mode = 0
        Me.SynDisplay9.Name = "SynDisplay9"
        Me.SynDisplay9.OU = "0.00"
        Me.SynDisplay9.PV = "0.00"
        Me.SynDisplay9.Size = New System.Drawing.Size(84, 52)
        Me.SynDisplay9.SP = "0.00"
        Me.SynDisplay9.Style = 0
        Me.SynDisplay9.TabIndex = 9
        Me.SynDisplay9.Tag = "pH-2"
        Me.SynDisplay9.Unit = -1
        '
        'SynDisplay10
        '
        Me.SynDisplay10.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SynDisplay10.Location = New System.Drawing.Point(688, 10)
        Me.SynDisplay10.LpName = "LoopName"
        Me.SynDisplay10.LpNum = -1
        Me.SynDisplay10.Mode = 0
        Me.SynDisplay10.Name = "SynDisplay10"
        Me.SynDisplay10.OU = "0.00"
        Me.SynDisplay10.PV = "0.00"
        Me.SynDisplay10.Size = New System.Drawing.Size(84, 52)
        Me.SynDisplay10.SP = "0.00"
        Me.SynDisplay10.Style = 0
        Me.SynDisplay10.TabIndex = 10
        Me.SynDisplay10.Tag = "REDOX"
        Me.SynDisplay10.Unit = -1
        '
        'SynDisplay11
        '
        Me.SynDisplay11.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SynDisplay11.Location = New System.Drawing.Point(592, 74)
        Me.SynDisplay11.LpName = "LoopName"
        Me.SynDisplay11.LpNum = -1
        Me.SynDisplay11.Mode = 0
        Me.SynDisplay11.Name = "SynDisplay11"
        Me.SynDisplay11.OU = "0.00"
        Me.SynDisplay11.PV = "0.00"
        Me.SynDisplay11.Size = New System.Drawing.Size(84, 52)
        Me.SynDisplay11.SP = "0.00"
        Me.SynDisplay11.Style = 0
        Me.SynDisplay11.TabIndex = 11
        Me.SynDisplay11.Tag = "DO-1"
        Me.SynDisplay11.Unit = -1
        '
        'SynDisplay12
        '
        Me.SynDisplay12.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SynDisplay12.Location = New System.Drawing.Point(688, 74)
        Me.SynDisplay12.LpName = "LoopName"
        Me.SynDisplay12.LpNum = -1
        Me.SynDisplay12.Mode = 0
        Me.SynDisplay12.Name = "SynDisplay12"
        Me.SynDisplay12.OU = "0.00"
        Me.SynDisplay12.PV = "0.00"
        Me.SynDisplay12.Size = New System.Drawing.Size(84, 52)
        Me.SynDisplay12.SP = "0.00"
        Me.SynDisplay12.Style = 0
        Me.SynDisplay12.TabIndex = 12
        Me.SynDisplay12.Tag = "DO-2"
        Me.SynDisplay12.Unit = -1
        '
        'SynDisplay13
        '
        Me.SynDisplay13.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SynDisplay13.Location = New System.Drawing.Point(688, 222)
        Me.SynDisplay13.LpName = "LoopName"
        Me.SynDisplay13.LpNum = -1
        Me.SynDisplay13.Mode = 0
        Me.SynDisplay13.Name = "SynDisplay13"
        Me.SynDisplay13.OU = "0.00"
        Me.SynDisplay13.PV = "0.00"
        Me.SynDisplay13.Size = New System.Drawing.Size(84, 52)
        Me.SynDisplay13.SP = "0.00"
        Me.SynDisplay13.Style = 0
        Me.SynDisplay13.TabIndex = 13
        Me.SynDisplay13.Tag = "Pump1"
        Me.SynDisplay13.Unit = -1
        '
        'SynDisplay14
        '
        Me.SynDisplay14.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SynDisplay14.Location = New System.Drawing.Point(688, 294)
        Me.SynDisplay14.LpName = "LoopName"
        Me.SynDisplay14.LpNum = -1
        Me.SynDisplay14.Mode = 0
        Me.SynDisplay14.Name = "SynDisplay14"
        Me.SynDisplay14.OU = "0.00"
        Me.SynDisplay14.PV = "0.00"
        Me.SynDisplay14.Size = New System.Drawing.Size(84, 52)
        Me.SynDisplay14.SP = "0.00"
        Me.SynDisplay14.Style = 0
        Me.SynDisplay14.TabIndex = 14
        Me.SynDisplay14.Tag = "Pump2"
        Me.SynDisplay14.Unit = -1
        '
        'SynDisplay15
        '
        Me.SynDisplay15.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SynDisplay15.Location = New System.Drawing.Point(688, 366)
        Me.SynDisplay15.LpName = "LoopName"
        Me.SynDisplay15.LpNum = -1
        Me.SynDisplay15.Mode = 0
        Me.SynDisplay15.Name = "SynDisplay15"
        Me.SynDisplay15.OU = "0.00"
        Me.SynDisplay15.PV = "0.00"
        Me.SynDisplay15.Size = New System.Drawing.Size(84, 52)
        Me.SynDisplay15.SP = "0.00"
        Me.SynDisplay15.Style = 0
        Me.SynDisplay15.TabIndex = 15
        Me.SynDisplay15.Tag = "Pump3"
        Me.SynDisplay15.Unit = -1
        '
        'SynDisplay16
        '
        Me.SynDisplay16.BackColor = System.Drawing.Color.White
        Me.SynDisplay16.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SynDisplay16.Location = New System.Drawing.Point(504, 182)
        Me.SynDisplay16.LpName = "LoopName"
        Me.SynDisplay16.LpNum = -1
        Me.SynDisplay16.Mode = 0
        Me.SynDisplay16.Name = "SynDisplay16"
        Me.SynDisplay16.OU = "0.00"
        Me.SynDisplay16.PV = "0.00"
        Me.SynDisplay16.Size = New System.Drawing.Size(84, 52)
        Me.SynDisplay16.SP = "0.00"
        Me.SynDisplay16.Style = 0
        Me.SynDisplay16.TabIndex = 16
        Me.SynDisplay16.Tag = "Exhst"
        Me.SynDisplay16.Unit = -1
        '
        'picMotor
        '
        Me.picMotor.BackgroundImage = CType(resources.GetObject("picMotor.BackgroundImage"), System.Drawing.Image)
        Me.picMotor.Image = CType(resources.GetObject("picMotor.Image"), System.Drawing.Image)
        Me.picMotor.Location = New System.Drawing.Point(368, 86)
        Me.picMotor.Name = "picMotor"
        Me.picMotor.Size = New System.Drawing.Size(35, 96)
        Me.picMotor.TabIndex = 17
        Me.picMotor.TabStop = False
        '
        'picP1
        '
        Me.picP1.BackgroundImage = CType(resources.GetObject("picP1.BackgroundImage"), System.Drawing.Image)
        Me.picP1.Location = New System.Drawing.Point(620, 224)
        Me.picP1.Name = "picP1"
        Me.picP1.Size = New System.Drawing.Size(52, 50)
        Me.picP1.TabIndex = 18
        Me.picP1.TabStop = False
        '
        'picP2
        '
        Me.picP2.BackgroundImage = CType(resources.GetObject("picP2.BackgroundImage"), System.Drawing.Image)
        Me.picP2.Location = New System.Drawing.Point(620, 296)
        Me.picP2.Name = "picP2"
        Me.picP2.Size = New System.Drawing.Size(54, 52)
        Me.picP2.TabIndex = 19
        Me.picP2.TabStop = False
        '
        'picP3
        '
        Me.picP3.BackgroundImage = CType(resources.GetObject("picP3.BackgroundImage"), System.Drawing.Image)
        Me.picP3.Location = New System.Drawing.Point(620, 368)
        Me.picP3.Name = "picP3"
        Me.picP3.Size = New System.Drawing.Size(54, 52)
        Me.picP3.TabIndex = 20
        Me.picP3.TabStop = False
        '
        'SynDisplay1
        '
        Me.SynDisplay1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SynDisplay1.Location = New System.Drawing.Point(8, 22)
        Me.SynDisplay1.LpName = "LoopName"
        Me.SynDisplay1.LpNum = -1
        Me.SynDisplay1.Mode = 0
        Me.SynDisplay1.Name = "SynDisplay1"
        Me.SynDisplay1.OU = "0.00"
        Me.SynDisplay1.PV = "0.00"
        Me.SynDisplay1.Size = New System.Drawing.Size(84, 52)
        Me.SynDisplay1.SP = "0.00"
        Me.SynDisplay1.Style = 0
        Me.SynDisplay1.TabIndex = 25
        Me.SynDisplay1.Tag = "Air"
        Me.SynDisplay1.Unit = -1
        '
        'SynValve1
        '
        Me.SynValve1.BackColor = System.Drawing.Color.White
        Me.SynValve1.DevNum = -1
        Me.SynValve1.Location = New System.Drawing.Point(146, 285)
        Me.SynValve1.ModNum = -1
        Me.SynValve1.Name = "SynValve1"
        Me.SynValve1.Size = New System.Drawing.Size(40, 46)
        Me.SynValve1.TabIndex = 26
        Me.SynValve1.Tag = "TY-5K"
        Me.SynValve1.ValveName = ""
        Me.SynValve1.ValveOn = False
        Me.SynValve1.Visible = False
        '
        'SynValve2
        '
        Me.SynValve2.BackColor = System.Drawing.Color.White
        Me.SynValve2.DevNum = -1
        Me.SynValve2.Location = New System.Drawing.Point(542, 376)
        Me.SynValve2.ModNum = -1
        Me.SynValve2.Name = "SynValve2"
        Me.SynValve2.Size = New System.Drawing.Size(40, 46)
        Me.SynValve2.TabIndex = 27
        Me.SynValve2.ValveName = ""
        Me.SynValve2.ValveOn = False
        Me.SynValve2.Visible = False
        '
        'SynValve3
        '
        Me.SynValve3.BackColor = System.Drawing.Color.White
        Me.SynValve3.DevNum = -1
        Me.SynValve3.Location = New System.Drawing.Point(610, 132)
        Me.SynValve3.ModNum = -1
        Me.SynValve3.Name = "SynValve3"
        Me.SynValve3.Size = New System.Drawing.Size(40, 46)
        Me.SynValve3.TabIndex = 28
        Me.SynValve3.Tag = "FY-3A"
        Me.SynValve3.ValveName = ""
        Me.SynValve3.ValveOn = False
        Me.SynValve3.Visible = False
        '
        'picSpargeTrap
        '
        Me.picSpargeTrap.Image = CType(resources.GetObject("picSpargeTrap.Image"), System.Drawing.Image)
        Me.picSpargeTrap.Location = New System.Drawing.Point(291, 152)
        Me.picSpargeTrap.Name = "picSpargeTrap"
        Me.picSpargeTrap.Size = New System.Drawing.Size(36, 17)
        Me.picSpargeTrap.TabIndex = 29
        Me.picSpargeTrap.TabStop = False
        '
        'picExhTrap
        '
        Me.picExhTrap.Image = CType(resources.GetObject("picExhTrap.Image"), System.Drawing.Image)
        Me.picExhTrap.Location = New System.Drawing.Point(564, 135)
        Me.picExhTrap.Name = "picExhTrap"
        Me.picExhTrap.Size = New System.Drawing.Size(17, 35)
        Me.picExhTrap.TabIndex = 30
        Me.picExhTrap.TabStop = False
        '
        'SynValve4
        '
        Me.SynValve4.BackColor = System.Drawing.Color.White
        Me.SynValve4.DevNum = -1
        Me.SynValve4.Location = New System.Drawing.Point(261, 104)
        Me.SynValve4.ModNum = -1
        Me.SynValve4.Name = "SynValve4"
        Me.SynValve4.Size = New System.Drawing.Size(40, 46)
        Me.SynValve4.TabIndex = 31
        Me.SynValve4.Tag = "FY-2B"
        Me.SynValve4.ValveName = ""
        Me.SynValve4.ValveOn = False
        Me.SynValve4.Visible = False
        '
        'SynValve5
        '
        Me.SynValve5.BackColor = System.Drawing.Color.White
        Me.SynValve5.DevNum = -1
        Me.SynValve5.Location = New System.Drawing.Point(192, 184)
        Me.SynValve5.ModNum = -1
        Me.SynValve5.Name = "SynValve5"
        Me.SynValve5.Size = New System.Drawing.Size(40, 46)
        Me.SynValve5.TabIndex = 32
        Me.SynValve5.Tag = "FY-2A"
        Me.SynValve5.ValveName = ""
        Me.SynValve5.ValveOn = False
        Me.SynValve5.Visible = False
        '
        'SynValve6
        '
        Me.SynValve6.BackColor = System.Drawing.Color.White
        Me.SynValve6.DevNum = -1
        Me.SynValve6.Location = New System.Drawing.Point(668, 172)
        Me.SynValve6.ModNum = -1
        Me.SynValve6.Name = "SynValve6"
        Me.SynValve6.Size = New System.Drawing.Size(40, 46)
        Me.SynValve6.TabIndex = 33
        Me.SynValve6.Tag = "FY-3B"
        Me.SynValve6.ValveName = ""
        Me.SynValve6.ValveOn = False
        Me.SynValve6.Visible = False
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(98, 389)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(50, 13)
        Me.Label1.TabIndex = 34
        Me.Label1.Text = "Water In"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(92, 291)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(58, 13)
        Me.Label2.TabIndex = 35
        Me.Label2.Text = "Water Out"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(660, 137)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(50, 12)
        Me.Label3.TabIndex = 36
        Me.Label3.Text = "Exhaust"
        '
        'lblHtrR
        '
        Me.lblHtrR.BackColor = System.Drawing.Color.Red
        Me.lblHtrR.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHtrR.Location = New System.Drawing.Point(490, 314)
        Me.lblHtrR.Name = "lblHtrR"
        Me.lblHtrR.Size = New System.Drawing.Size(12, 72)
        Me.lblHtrR.TabIndex = 37
        Me.lblHtrR.Tag = "Heater"
        Me.lblHtrR.Visible = False
        '
        'lblHtrL
        '
        Me.lblHtrL.BackColor = System.Drawing.Color.Red
        Me.lblHtrL.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHtrL.Location = New System.Drawing.Point(273, 314)
        Me.lblHtrL.Name = "lblHtrL"
        Me.lblHtrL.Size = New System.Drawing.Size(12, 72)
        Me.lblHtrL.TabIndex = 38
        Me.lblHtrL.Tag = "Heater"
        Me.lblHtrL.Visible = False
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(224, 372)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(44, 18)
        Me.Label4.TabIndex = 39
        Me.Label4.Text = "Heater"
        '
        'lblLv1
        '
        Me.lblLv1.BackColor = System.Drawing.Color.Red
        Me.lblLv1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLv1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLv1.ForeColor = System.Drawing.Color.White
        Me.lblLv1.Location = New System.Drawing.Point(150, 10)
        Me.lblLv1.Name = "lblLv1"
        Me.lblLv1.Size = New System.Drawing.Size(36, 18)
        Me.lblLv1.TabIndex = 40
        Me.lblLv1.Text = "Lvl 1"
        '
        'lblLv2
        '
        Me.lblLv2.BackColor = System.Drawing.Color.Red
        Me.lblLv2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLv2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLv2.ForeColor = System.Drawing.Color.White
        Me.lblLv2.Location = New System.Drawing.Point(200, 10)
        Me.lblLv2.Name = "lblLv2"
        Me.lblLv2.Size = New System.Drawing.Size(36, 18)
        Me.lblLv2.TabIndex = 41
        Me.lblLv2.Text = "Lvl 2"
        '
        'lblLv3
        '
        Me.lblLv3.BackColor = System.Drawing.Color.Red
        Me.lblLv3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLv3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLv3.ForeColor = System.Drawing.Color.White
        Me.lblLv3.Location = New System.Drawing.Point(248, 10)
        Me.lblLv3.Name = "lblLv3"
        Me.lblLv3.Size = New System.Drawing.Size(36, 18)
        Me.lblLv3.TabIndex = 42
        Me.lblLv3.Text = "Lvl 3"
        Me.lblLv3.Visible = False
        '
        'picAn1
        '
        Me.picAn1.Image = CType(resources.GetObject("picAn1.Image"), System.Drawing.Image)
        Me.picAn1.Location = New System.Drawing.Point(8, 302)
        Me.picAn1.Name = "picAn1"
        Me.picAn1.Size = New System.Drawing.Size(38, 42)
        Me.picAn1.TabIndex = 43
        Me.picAn1.TabStop = False
        Me.picAn1.Visible = False
        '
        'picAN2
        '
        Me.picAN2.Image = CType(resources.GetObject("picAN2.Image"), System.Drawing.Image)
        Me.picAN2.Location = New System.Drawing.Point(8, 350)
        Me.picAN2.Name = "picAN2"
        Me.picAN2.Size = New System.Drawing.Size(38, 40)
        Me.picAN2.TabIndex = 44
        Me.picAN2.TabStop = False
        Me.picAN2.Visible = False
        '
        'lblSparge
        '
        Me.lblSparge.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSparge.Location = New System.Drawing.Point(184, 108)
        Me.lblSparge.Name = "lblSparge"
        Me.lblSparge.Size = New System.Drawing.Size(58, 13)
        Me.lblSparge.TabIndex = 45
        Me.lblSparge.Text = "Sparge"
        Me.lblSparge.Visible = False
        '
        'picVCool
        '
        Me.picVCool.Image = CType(resources.GetObject("picVCool.Image"), System.Drawing.Image)
        Me.picVCool.Location = New System.Drawing.Point(54, 306)
        Me.picVCool.Name = "picVCool"
        Me.picVCool.Size = New System.Drawing.Size(36, 36)
        Me.picVCool.TabIndex = 46
        Me.picVCool.TabStop = False
        Me.picVCool.Visible = False
        '
        'picVHeat
        '
        Me.picVHeat.Image = CType(resources.GetObject("picVHeat.Image"), System.Drawing.Image)
        Me.picVHeat.Location = New System.Drawing.Point(52, 358)
        Me.picVHeat.Name = "picVHeat"
        Me.picVHeat.Size = New System.Drawing.Size(30, 30)
        Me.picVHeat.TabIndex = 47
        Me.picVHeat.TabStop = False
        Me.picVHeat.Visible = False
        '
        'pic3Way
        '
        Me.pic3Way.BackColor = System.Drawing.Color.LimeGreen
        Me.pic3Way.Image = CType(resources.GetObject("pic3Way.Image"), System.Drawing.Image)
        Me.pic3Way.Location = New System.Drawing.Point(150, 288)
        Me.pic3Way.Name = "pic3Way"
        Me.pic3Way.Size = New System.Drawing.Size(32, 32)
        Me.pic3Way.TabIndex = 48
        Me.pic3Way.TabStop = False
        Me.pic3Way.Visible = False
        '
        'lblB310Htr
        '
        Me.lblB310Htr.BackColor = System.Drawing.Color.Red
        Me.lblB310Htr.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblB310Htr.Location = New System.Drawing.Point(224, 392)
        Me.lblB310Htr.Name = "lblB310Htr"
        Me.lblB310Htr.Size = New System.Drawing.Size(38, 24)
        Me.lblB310Htr.TabIndex = 49
        Me.lblB310Htr.Tag = "Heater"
        Me.lblB310Htr.Visible = False
        '
        'picCircPump
        '
        Me.picCircPump.BackColor = System.Drawing.Color.LimeGreen
        Me.picCircPump.Image = CType(resources.GetObject("picCircPump.Image"), System.Drawing.Image)
        Me.picCircPump.Location = New System.Drawing.Point(172, 394)
        Me.picCircPump.Name = "picCircPump"
        Me.picCircPump.Size = New System.Drawing.Size(32, 32)
        Me.picCircPump.TabIndex = 50
        Me.picCircPump.TabStop = False
        Me.picCircPump.Visible = False
        '
        'picAN3
        '
        Me.picAN3.Image = CType(resources.GetObject("picAN3.Image"), System.Drawing.Image)
        Me.picAN3.Location = New System.Drawing.Point(8, 400)
        Me.picAN3.Name = "picAN3"
        Me.picAN3.Size = New System.Drawing.Size(40, 32)
        Me.picAN3.TabIndex = 51
        Me.picAN3.TabStop = False
        Me.picAN3.Visible = False
        '
        'picAN4
        '
        Me.picAN4.Image = CType(resources.GetObject("picAN4.Image"), System.Drawing.Image)
        Me.picAN4.Location = New System.Drawing.Point(60, 402)
        Me.picAN4.Name = "picAN4"
        Me.picAN4.Size = New System.Drawing.Size(36, 30)
        Me.picAN4.TabIndex = 52
        Me.picAN4.TabStop = False
        Me.picAN4.Visible = False
        '
        'lblCPump
        '
        Me.lblCPump.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCPump.Location = New System.Drawing.Point(150, 426)
        Me.lblCPump.Name = "lblCPump"
        Me.lblCPump.Size = New System.Drawing.Size(68, 12)
        Me.lblCPump.TabIndex = 53
        Me.lblCPump.Text = "Circ. Pump"
        Me.lblCPump.Visible = False
        '
        'picTMFCAir
        '
        Me.picTMFCAir.BackColor = System.Drawing.Color.Red
        Me.picTMFCAir.Image = CType(resources.GetObject("picTMFCAir.Image"), System.Drawing.Image)
        Me.picTMFCAir.Location = New System.Drawing.Point(95, 24)
        Me.picTMFCAir.Name = "picTMFCAir"
        Me.picTMFCAir.Size = New System.Drawing.Size(32, 32)
        Me.picTMFCAir.TabIndex = 54
        Me.picTMFCAir.TabStop = False
        Me.picTMFCAir.Tag = "-1"
        Me.picTMFCAir.Visible = False
        '
        'picTMFCO2
        '
        Me.picTMFCO2.BackColor = System.Drawing.Color.Red
        Me.picTMFCO2.Image = CType(resources.GetObject("picTMFCO2.Image"), System.Drawing.Image)
        Me.picTMFCO2.Location = New System.Drawing.Point(95, 100)
        Me.picTMFCO2.Name = "picTMFCO2"
        Me.picTMFCO2.Size = New System.Drawing.Size(32, 32)
        Me.picTMFCO2.TabIndex = 55
        Me.picTMFCO2.TabStop = False
        Me.picTMFCO2.Tag = "-1"
        Me.picTMFCO2.Visible = False
        '
        'picTMFCN2
        '
        Me.picTMFCN2.BackColor = System.Drawing.Color.Red
        Me.picTMFCN2.Image = CType(resources.GetObject("picTMFCN2.Image"), System.Drawing.Image)
        Me.picTMFCN2.Location = New System.Drawing.Point(95, 176)
        Me.picTMFCN2.Name = "picTMFCN2"
        Me.picTMFCN2.Size = New System.Drawing.Size(32, 32)
        Me.picTMFCN2.TabIndex = 56
        Me.picTMFCN2.TabStop = False
        Me.picTMFCN2.Tag = "-1"
        Me.picTMFCN2.Visible = False
        '
        'picTMFCCO2
        '
        Me.picTMFCCO2.BackColor = System.Drawing.Color.Red
        Me.picTMFCCO2.Image = CType(resources.GetObject("picTMFCCO2.Image"), System.Drawing.Image)
        Me.picTMFCCO2.Location = New System.Drawing.Point(95, 252)
        Me.picTMFCCO2.Name = "picTMFCCO2"
        Me.picTMFCCO2.Size = New System.Drawing.Size(32, 32)
        Me.picTMFCCO2.TabIndex = 57
        Me.picTMFCCO2.TabStop = False
        Me.picTMFCCO2.Tag = "-1"
        Me.picTMFCCO2.Visible = False
        '
        'picTMFCGasFlo
        '
        Me.picTMFCGasFlo.BackColor = System.Drawing.Color.Red
        Me.picTMFCGasFlo.Image = CType(resources.GetObject("picTMFCGasFlo.Image"), System.Drawing.Image)
        Me.picTMFCGasFlo.Location = New System.Drawing.Point(135, 100)
        Me.picTMFCGasFlo.Name = "picTMFCGasFlo"
        Me.picTMFCGasFlo.Size = New System.Drawing.Size(32, 32)
        Me.picTMFCGasFlo.TabIndex = 58
        Me.picTMFCGasFlo.TabStop = False
        Me.picTMFCGasFlo.Tag = "-1"
        Me.picTMFCGasFlo.Visible = False
        '
        'Timer2
        '
        Me.Timer2.Interval = 500
        '
        'frmSynoptic
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(784, 438)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblCPump)
        Me.Controls.Add(Me.picTMFCGasFlo)
        Me.Controls.Add(Me.picTMFCCO2)
        Me.Controls.Add(Me.picTMFCN2)
        Me.Controls.Add(Me.picTMFCO2)
        Me.Controls.Add(Me.picTMFCAir)
        Me.Controls.Add(Me.picAN4)
        Me.Controls.Add(Me.picAN3)
        Me.Controls.Add(Me.picCircPump)
        Me.Controls.Add(Me.lblB310Htr)
        Me.Controls.Add(Me.pic3Way)
        Me.Controls.Add(Me.picVHeat)
        Me.Controls.Add(Me.picVCool)
        Me.Controls.Add(Me.picAN2)
        Me.Controls.Add(Me.picAn1)
        Me.Controls.Add(Me.lblLv3)
        Me.Controls.Add(Me.lblLv2)
        Me.Controls.Add(Me.lblLv1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblHtrL)
        Me.Controls.Add(Me.lblHtrR)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.SynValve6)
        Me.Controls.Add(Me.SynValve5)
        Me.Controls.Add(Me.SynValve4)
        Me.Controls.Add(Me.picExhTrap)
        Me.Controls.Add(Me.picSpargeTrap)
        Me.Controls.Add(Me.SynValve3)
        Me.Controls.Add(Me.SynValve2)
        Me.Controls.Add(Me.SynValve1)
        Me.Controls.Add(Me.SynDisplay1)
        Me.Controls.Add(Me.picP3)
        Me.Controls.Add(Me.picP2)
        Me.Controls.Add(Me.picP1)
        Me.Controls.Add(Me.picMotor)
        Me.Controls.Add(Me.SynDisplay16)
        Me.Controls.Add(Me.SynDisplay15)
        Me.Controls.Add(Me.SynDisplay14)
        Me.Controls.Add(Me.SynDisplay13)
        Me.Controls.Add(Me.SynDisplay12)
        Me.Controls.Add(Me.SynDisplay11)
        Me.Controls.Add(Me.SynDisplay10)
        Me.Controls.Add(Me.SynDisplay9)
        Me.Controls.Add(Me.SynDisplay8)
        Me.Controls.Add(Me.SynDisplay7)
        Me.Controls.Add(Me.SynDisplay6)
        Me.Controls.Add(Me.SynDisplay4)
        Me.Controls.Add(Me.SynDisplay3)
        Me.Controls.Add(Me.SynDisplay2)
        Me.Controls.Add(Me.picSynoptic)
        Me.Controls.Add(Me.lblSparge)
        Me.Controls.Add(Me.SynDisplay5)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmSynoptic"
        Me.Tag = "DO2"
        Me.ResumeLayout(False)

    End Sub

End Class
