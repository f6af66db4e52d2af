Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Runtime.Serialization
Imports System.Windows.Forms
Imports B310CTRL
Imports DORVONIA.RalmeVo

''' <summary>
''' A unit configuration file as the setup screens use it: Module1.SaveConfigFile writes it from goLoops,
''' Module1.LoadConfigFile reads it into the unit's D:\Active\CONTROL0.CFG, and SendFileDBtoDLL brings each
''' loop back into goLoops, as frmFile and frmTabSetup do. The controllers are those of a clsB310ControlBus
''' on COM1 of the B310 stand-in. Module1 and Globals are the program's own (Friend) modules, reached by
''' reflection on DORVONIA.exe.
''' </summary>
<Collection("B310 stand-in")>
Public Class ConfigFileTests
    Implements IClassFixture(Of ConfigFileTests.Program)

    Private Shared ReadOnly Exe As Assembly = GetType(frmMain).Assembly
    Private Shared ReadOnly Globals As Type = Exe.GetType("DORVONIA.RalmeVo.Globals")
    Private Shared ReadOnly Module1 As Type = Exe.GetType("DORVONIA.RalmeVo.Module1")
    Private Shared ReadOnly Types() As clsB310Loop.LpType = {clsB310Loop.LpType.LT_TEMP, clsB310Loop.LpType.LT_AGIT, clsB310Loop.LpType.LT_PH, clsB310Loop.LpType.LT_DO}

    ''' <summary>
    ''' The globals the start fills: frmMain.New opens the bus, frmMain_Load puts the controllers in
    ''' objController and their loops in goLoops, UpdateControllerStatus sets bHasHdw for an active
    ''' controller, and frmMain is MainForm (only its message line is used here).
    ''' </summary>
    Public Class Program
        Implements IDisposable
        Public ReadOnly Drives As New WinDrives()
        Public ReadOnly Bench As New B310Bench()
        Public ReadOnly Ctrl As clsB310Controller

        Public Sub New()
            Drives.Put("D:\Active\CONTROL0.CFG", File.ReadAllText(DefFile()))
            Dim cwd As String = Environment.CurrentDirectory
            Environment.CurrentDirectory = Bench.Folder
            Dim bus As New clsB310ControlBus(1, 38400)
            Environment.CurrentDirectory = cwd
            SetGlobal("objControlBus", bus)
            Ctrl = bus.Controllers(0)
            Dim until As Date = Now.AddSeconds(20)
            While Not Ctrl.Active And Now < until
                Threading.Thread.Sleep(100)
            End While
            CType(GetGlobal("objController"), clsB310Controller())(0) = Ctrl
            For m As Integer = 0 To 31
                Loops(0, m) = Ctrl.Loops(m)
            Next
            SetGlobal("bHasHdw", Ctrl.Active)
            SetGlobal("gobjLogger", New clsDataLogger(Loops))
            Dim main As frmMain = CType(FormatterServices.GetUninitializedObject(GetType(frmMain)), frmMain)
            GC.SuppressFinalize(main)
            GetType(frmMain).GetProperty("P2LabelErrMsg", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(main, New Label)
            SetGlobal("MainForm", main)
        End Sub

        ''' <summary>The BF510 default unit file that FillUnitIni copies to CONTROL0.CFG.</summary>
        Friend Shared Function DefFile(<CallerFilePath> Optional ByVal Here As String = "") As String
            Return Path.Combine(Path.GetDirectoryName(Here), "..", "..", "003_DORVONIARalmeVo", "drives", "C", "DORVONIA", "Locked", "BF510CONTROL.DEF")
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            CType(GetGlobal("objControlBus"), clsB310ControlBus).Dispose()
            Bench.Dispose()
            Drives.Dispose()
        End Sub
    End Class

    Private ReadOnly Fx As Program

    Public Sub New(ByVal Fixture As Program)
        Fx = Fixture
    End Sub

    Private Shared Function GetGlobal(ByVal Name As String) As Object
        Return Globals.GetField(Name).GetValue(Nothing)
    End Function

    Private Shared Sub SetGlobal(ByVal Name As String, ByVal Value As Object)
        Globals.GetField(Name).SetValue(Nothing, Value)
    End Sub

    Private Shared ReadOnly Property Loops As clsB310Loop(,)
        Get
            Return CType(GetGlobal("goLoops"), clsB310Loop(,))
        End Get
    End Property

    Private Shared Property UnitName As String
        Get
            Return CStr(GetGlobal("UnitIni").GetValue(0).UnitName)
        End Get
        Set(ByVal Value As String)
            Dim units As Array = CType(GetGlobal("UnitIni"), Array)
            Dim unit As ValueType = CType(units.GetValue(0), ValueType)
            unit.GetType().GetField("UnitName").SetValue(unit, Value)
            units.SetValue(unit, 0)
        End Set
    End Property

    ''' <summary>
    ''' Runs Job and returns the titles of the message boxes it showed, each closed by a timer.
    ''' </summary>
    Private Shared Function Reports(ByVal Job As Action) As List(Of String)
        Dim shown As New List(Of String)
        Using t As New Timer With {.Interval = 300}
            AddHandler t.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                       shown.Add(f.Text)
                                       f.Close()
                                   Next
                               End Sub
            t.Start()
            Job()
        End Using
        Return shown
    End Function

    ''' <summary>
    ''' Unit 0 named Name, loops 0..15 active with names, types and set points from their number, saved
    ''' to a new file; then all of them changed, so only a load can bring them back.
    ''' </summary>
    Private Function SaveUnit(ByVal Name As String) As String
        Dim sFile As String = "D:\Active\" & Name & ".rp3"
        File.Delete(Fx.Drives.Real(sFile))
        UnitName = Name
        For i As Integer = 0 To 15
            Loops(0, i).Active = True
            Loops(0, i).LpName = "L" & i
            Loops(0, i).LoopType = Types(i Mod 4)
            Loops(0, i).SetPoint = i + 0.5!
        Next
        Assert.Empty(Reports(Sub() Module1.GetMethod("SaveConfigFile").Invoke(Nothing, {sFile, 0, New ProgressBar})))
        UnitName = "changed"
        For i As Integer = 0 To 15
            Loops(0, i).LpName = "changed"
            Loops(0, i).LoopType = clsB310Loop.LpType.LT_GAS
            Loops(0, i).SetPoint = 99
        Next
        Return sFile
    End Function

    ''' <summary>Loads sFile into unit 0 as the setup screens do; returns the message box titles.</summary>
    Private Function LoadUnit(ByVal sFile As String) As List(Of String)
        Return Reports(Sub()
                           Module1.GetMethod("LoadConfigFile").Invoke(Nothing, {sFile, 0, New ProgressBar})
                           For i As Integer = 0 To 31
                               Loops(0, i) = Fx.Ctrl.Loops(i)
                               Module1.GetMethod("SendFileDBtoDLL").Invoke(Nothing, {0, i})
                           Next
                       End Sub)
    End Function

    Private Shared Sub AssertLoopsBack()
        For i As Integer = 0 To 15
            Assert.Equal("L" & i, Loops(0, i).LpName)
            Assert.Equal(Types(i Mod 4), Loops(0, i).LoopType)
            Assert.Equal(i + 0.5!, Loops(0, i).SetPoint)
        Next
    End Sub

    <Fact>
    Public Sub SaveThenLoad_BringsTheUnitNameAndEveryLoopBack()
        Dim sFile As String = SaveUnit("VesselA")

        Assert.Empty(LoadUnit(sFile))

        Assert.Equal("VesselA", UnitName)
        AssertLoopsBack()
    End Sub

    <Fact>
    Public Sub FileWithoutEnd_IsReportedAndWhatWasReadStays()
        Dim sFile As String = SaveUnit("VesselB")
        File.WriteAllText(Fx.Drives.Real(sFile), File.ReadAllText(Fx.Drives.Real(sFile)).Replace("[END]", ""))

        Assert.Equal(New String() {"ERROR - Loop Section Not Found"}, LoadUnit(sFile).ToArray())

        Assert.Equal("VesselB", UnitName)
        AssertLoopsBack()
    End Sub

    ''' <summary>
    ''' The start's check of a unit file against its DEF file (ValidateConfigFile): a key the DEF lacks is
    ''' dropped, and the values after it stay, a key that a loop section holds twice (Dispnum) included.
    ''' </summary>
    <Fact>
    Public Sub ValidateConfigFile_KeyTheDefaultLacks_IsDroppedAndLaterValuesStay()
        Dim def As String = File.ReadAllText(Program.DefFile())
        Dim kept As String = def.Replace("UnitName=BF510", "UnitName=Vessel7")
        Dim second As Integer = kept.IndexOf("Dispnum=1", kept.IndexOf("Dispnum=1", kept.IndexOf("[00]")) + 1)
        kept = kept.Remove(second, 9).Insert(second, "Dispnum=9")
        Fx.Drives.Put("C:\DORVONIA\Locked\BF510CONTROL.DEF", def)
        Fx.Drives.Put("D:\Active\CONTROL1.CFG", kept.Replace("[CONTROLLER]" & vbCrLf, "[CONTROLLER]" & vbCrLf & "OldKey=1" & vbCrLf))
        Dim defFile As Object = GetGlobal("gsDefFile")
        SetGlobal("gsDefFile", "C:\DORVONIA\Locked\BF510CONTROL.DEF")
        Try
            Reports(Sub() Module1.GetMethod("ValidateConfigFile").Invoke(Nothing, {1}))
        Finally
            SetGlobal("gsDefFile", defFile)
        End Try

        Assert.Equal(kept, File.ReadAllText(Fx.Drives.Real("D:\Active\CONTROL1.CFG")))
    End Sub

    ''' <summary>
    ''' A unit with four mass flow controllers in gas mix mode 1, saved as the setup screen saves it
    ''' (BuildCfgInfo): the fourth one's CO2 loop scales its output by 20, as the other CO2 flow loops do.
    ''' </summary>
    <Fact>
    Public Sub BuildCfgInfo_FourMassFlowControllers_FourthCO2LoopHasOutputMult20()
        Fx.Drives.Put("C:\DORVONIA\Locked\BF510CONTROL.DEF", File.ReadAllText(Program.DefFile()))
        Fx.Drives.Put("D:\Active\CONTROL0.CFG", File.ReadAllText(Program.DefFile()))
        Reports(Sub() Module1.GetMethod("FillUnitIni").Invoke(Nothing, {0}))
        Dim units As Array = CType(GetGlobal("UnitIni"), Array)
        Dim unit As ValueType = CType(units.GetValue(0), ValueType)
        unit.GetType().GetField("NumTMFCs").SetValue(unit, 4)
        unit.GetType().GetField("GasMixMode").SetValue(unit, 1)
        units.SetValue(unit, 0)

        Reports(Sub() Module1.GetMethod("BuildCfgInfo").Invoke(Nothing, {0, False}))

        Dim lines As String() = File.ReadAllLines(Fx.Drives.Real("D:\Active\CONTROL0.CFG"))
        Dim at As Integer = Array.IndexOf(lines, "Loopname=CO2Flo (4)")
        Assert.True(at > 0)
        Assert.Equal("OutputMult=20", lines.Skip(at).First(Function(l) l.StartsWith("OutputMult=")))
    End Sub

    ''' <summary>
    ''' With no controller (bHasHdw False), a set point is stored in the unit file as asked (ChangeSetPoint),
    ''' and a span calibration, which has no loop to read, leaves the stored calibration (ChangeSpanCalib).
    ''' </summary>
    <Fact>
    Public Sub NoHardware_SetPointIsStoredAsAskedAndSpanCalibrationChangesNothing()
        Dim def As String = File.ReadAllText(Program.DefFile())
        Dim at As Integer = def.IndexOf("Setpoint=37", def.IndexOf("[01]"))
        Fx.Drives.Put("D:\Active\CONTROL0.CFG", def)
        SetGlobal("bHasHdw", False)
        Try
            Reports(Sub()
                        Module1.GetMethod("ChangeSetPoint").Invoke(Nothing, {0, 1, 25.5})
                        Module1.GetMethod("ChangeSpanCalib").Invoke(Nothing, {0, 5, 7.0!})
                    End Sub)
        Finally
            SetGlobal("bHasHdw", Fx.Ctrl.Active)
        End Try

        Assert.Equal(def.Remove(at, 11).Insert(at, "Setpoint=25.5"), File.ReadAllText(Fx.Drives.Real("D:\Active\CONTROL0.CFG")))
    End Sub

    ''' <summary>
    ''' The hourly save of the pump totals (PumpCalcTotalFlowRate) with unit 1 holding no loops: unit 2, which holds
    ''' loop 1 of its controller, still has that loop's total stored in its unit file.
    ''' </summary>
    <Fact>
    Public Sub HourlyPumpTotalSave_UnitWithoutLoops_LaterUnitsTotalIsStored()
        Dim def As String = File.ReadAllText(Program.DefFile())
        Dim at As Integer = def.IndexOf("TotalFlowRate=0", def.IndexOf("[01]"))
        Fx.Drives.Put("D:\Active\CONTROL2.CFG", def)
        ' Units 1 to 3 hold no loops but this one, whatever an earlier start in this process left.
        For m As Integer = 0 To 31
            Loops(1, m) = Nothing
            Loops(2, m) = Nothing
            Loops(3, m) = Nothing
        Next
        Loops(2, 1) = CType(GetGlobal("objControlBus"), clsB310ControlBus).Controllers(2).Loops(1)
        Loops(2, 1).PumpTotalFlowRate = 12.5
        SetGlobal("dLastTotalUpdate", #1/1/2000#)
        Try
            Assert.Empty(Reports(Sub() Module1.GetMethod("PumpCalcTotalFlowRate").Invoke(Nothing, {0, 1})))
        Finally
            Loops(2, 1) = Nothing
        End Try

        Assert.Equal(def.Remove(at, 15).Insert(at, "TotalFlowRate=12.5"), File.ReadAllText(Fx.Drives.Real("D:\Active\CONTROL2.CFG")))
    End Sub

    ''' <summary>
    ''' The DO cascade linearity (ChangeDOCascadeLinearity) of unit 2, whose loop slot 0 is empty and whose loop 1
    ''' is an agitation loop: the agitation loop takes the new linearity.
    ''' </summary>
    <Fact>
    Public Sub DOCascadeLinearity_UnitWithEmptyLoopSlot_AgitationLoopAfterItTakesIt()
        Fx.Drives.Put("D:\Active\CONTROL2.CFG", File.ReadAllText(Program.DefFile()))
        Dim agit As clsB310Loop = CType(GetGlobal("objControlBus"), clsB310ControlBus).Controllers(2).Loops(1)
        agit.LoopType = clsB310Loop.LpType.LT_AGIT
        Loops(2, 1) = agit
        Try
            Assert.Empty(Reports(Sub() Module1.GetMethod("ChangeDOCascadeLinearity").Invoke(Nothing, {2, 1.5!})))
        Finally
            Loops(2, 1) = Nothing
        End Try

        Assert.Equal(1.5!, agit.CascadeLinearity)
    End Sub

    ''' <summary>
    ''' The sterilize sequence of a second BF510 unit, made from the default as the setup screen's Save makes it
    ''' (CheckSterSeqFile with ForceCopy): it goes to that unit's file, with the outputs of that unit's options.
    ''' </summary>
    <Fact>
    Public Sub CheckSterSeqFile_SecondBF510Unit_WritesItsOwnFileWithItsOptions()
        Fx.Drives.Put("C:\DORVONIA\Locked\BF510SterSeq.DEF", File.ReadAllText(Path.Combine(Path.GetDirectoryName(Program.DefFile()), "BF510SterSeq.DEF")))
        File.Delete(Fx.Drives.Real("D:\Active\510STERCFG0.XML"))
        Dim units As Array = CType(GetGlobal("UnitIni"), Array)
        Dim before As Object = units.GetValue(1)
        Dim unit As ValueType = CType(units.GetValue(1), ValueType)
        unit.GetType().GetField("UnitType").SetValue(unit, 2)
        unit.GetType().GetField("ExhaustCondenser").SetValue(unit, 1)
        units.SetValue(unit, 1)
        Try
            Reports(Sub() Module1.GetMethod("CheckSterSeqFile").Invoke(Nothing, {1, True}))
        Finally
            units.SetValue(before, 1)
        End Try

        Assert.False(File.Exists(Fx.Drives.Real("D:\Active\510STERCFG0.XML")))
        Assert.Contains("TY-4A", File.ReadAllText(Fx.Drives.Real("D:\Active\510STERCFG1.XML")))
    End Sub
End Class
