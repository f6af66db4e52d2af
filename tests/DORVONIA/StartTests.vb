Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Threading
Imports System.Windows.Forms
Imports B310CTRL
Imports DORVONIA.RalmeVo

''' <summary>
''' DORVONIA's start: the loader's touch-screen calibration check (DalneNex.Startup), and frmMain opening the
''' control bus on COM1 of the B310 stand-in and loading the unit's loops, on drives seeded from the shipped data
''' (stubs/seed-drives.sh), as on a first start. The program's modules are Friend: reached by reflection.
''' </summary>
<Collection("B310 stand-in")>
Public Class StartTests

    Private Shared ReadOnly Exe As Assembly = GetType(frmMain).Assembly
    Private Shared ReadOnly Globals As Type = Exe.GetType("DORVONIA.RalmeVo.Globals")

    <Fact>
    Public Sub TSCalibration_DoneFlagPresent_ReturnsZeroAndShowsNothing()
        Using d As New WinDrives()
            d.Put("D:\ACTIVE\TSCalDone.txt")

            Dim res As Object = Exe.GetType("DalneNex.Startup").GetMethod("CheckTSCalibration").Invoke(Nothing, Nothing)

            Assert.Equal(0, CInt(res))
            Assert.Equal(0, Application.OpenForms.Count)
        End Using
    End Sub

    <Fact>
    Public Sub MainStart_UnitReportsItsType_LoopsAsShipped()
        Using d As New WinDrives(), bench As New B310Bench(Scale:=True), t As New Windows.Forms.Timer With {.Interval = 500}
            Dim locked As String = Seed(d.Root)
            ' frmMain closes itself (and its Closing ends the process) while another copy of this program runs.
            Dim running As MethodInfo = Exe.GetType("DORVONIA.RalmeVo.Module1").GetMethod("isProcessRunning")
            Dim until As Date = Now.AddMinutes(2)
            While CBool(running.Invoke(Nothing, Nothing)) And Now < until
                Thread.Sleep(1000)
            End While
            Assert.False(CBool(running.Invoke(Nothing, Nothing)), "another test host runs")
            ' The message boxes the start shows (on this thread) are answered and noted.
            Dim shown As New List(Of String)
            AddHandler t.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal AndAlso Not x.InvokeRequired).ToList()
                                       shown.Add(f.Text)
                                       f.Close()
                                   Next
                               End Sub
            t.Start()

            Dim main As frmMain = Nothing
            Dim cwd As String = Environment.CurrentDirectory
            Environment.CurrentDirectory = bench.Folder
            Try
                main = New frmMain()
                main.Show()
                t.Stop()

                ' A first start: the program makes its settings files from the shipped defaults.
                Assert.Equal({"ERROR-Loading INI File", "Restoring Default Configuration"}, shown)
                Dim bus As clsB310ControlBus = CType(Globals.GetField("objControlBus").GetValue(Nothing), clsB310ControlBus)
                Dim loops As clsB310Loop(,) = CType(Globals.GetField("goLoops").GetValue(Nothing), clsB310Loop(,))
                Assert.Equal(2, bus.Controllers(0).UnitType)
                Assert.Equal(-1, bus.Controllers(1).UnitType)
                Assert.Equal(2, CInt(Globals.GetField("UnitIni").GetValue(Nothing).GetValue(0).UnitType))
                Dim shipped As List(Of String()) = ShippedLoops(Path.Combine(locked, "BF510CONTROL.DEF"))
                Assert.Equal(32, shipped.Count)
                For n As Integer = 0 To 31
                    Assert.Same(bus.Controllers(0).Loops(n), loops(0, n))
                Next
                ' SendFileDBtoDLL loads the settings of loops 0..15.
                For n As Integer = 0 To 15
                    Assert.Equal(shipped(n)(0), loops(0, n).LpName)
                    Assert.Equal(CInt(shipped(n)(1)), CInt(loops(0, n).LoopType))
                Next
                Assert.Contains(main.MdiChildren, Function(f) f.GetType().Name = "Formcolor")
            Finally
                t.Stop()
                Environment.CurrentDirectory = cwd
                ' Disposed, not closed: frmMain's Closing ends the process.
                Dim bus As clsB310ControlBus = CType(Globals.GetField("objControlBus").GetValue(Nothing), clsB310ControlBus)
                bus?.Controllers(0).GSEScaleObj?.Dispose()
                bus?.Dispose()
                main?.Dispose()
            End Try
        End Using
    End Sub

    ''' <summary>Seeds the drives from the shipped data; returns C:\DORVONIA\Locked.</summary>
    Private Shared Function Seed(ByVal Root As String, <CallerFilePath> Optional ByVal Here As String = "") As String
        Dim p As Process = Process.Start(New ProcessStartInfo("sh", """" & Path.Combine(Path.GetDirectoryName(Here), "..", "..", "stubs", "seed-drives.sh") & """ """ & Root & """") With {.UseShellExecute = False})
        p.WaitForExit()
        Return Path.Combine(Root, "C", "DORVONIA", "Locked")
    End Function

    ''' <summary>Loopname and LoopType of each [NN] section of a unit DEF file.</summary>
    Private Shared Function ShippedLoops(ByVal DefFile As String) As List(Of String())
        Dim res As New List(Of String())
        For Each line As String In File.ReadAllLines(DefFile)
            If line.StartsWith("Loopname=") Then res.Add({line.Substring(9), ""})
            If line.StartsWith("LoopType=") Then res(res.Count - 1)(1) = line.Substring(9)
        Next
        Return res
    End Function

End Class
