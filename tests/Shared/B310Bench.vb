Imports System.Runtime.CompilerServices
Imports System.Threading

''' <summary>
''' A B310 controller line for tests: a socat pty pair in a temporary folder, whose COM1 end the
''' program's bus opens (from that folder as the working directory) and whose other end the B310
''' stand-in (stubs/B310Sim) serves. Run the tests with stubs/env.sh sourced.
''' </summary>
Public Class B310Bench
    Implements IDisposable

    Public ReadOnly Folder As String
    Private ReadOnly mProcs As New List(Of Process)
    Private ReadOnly mSimOut As New List(Of String)

    ''' <param name="Scale">Also the GSE scale stand-in on COM4, which each unit's controller opens once found.</param>
    Public Sub New(Optional ByVal Units As Integer = 1, Optional ByVal UnitType As Integer = 2, Optional ByVal Scale As Boolean = False)
        Folder = Path.Combine(Path.GetTempPath(), "b310" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Folder)
        Start("socat", "pty,raw,echo=0,link=" & Path.Combine(Folder, "COM1") & " pty,raw,echo=0,link=" & Path.Combine(Folder, "SIM"))
        Dim until As Date = Now.AddSeconds(10)
        While Not (File.Exists(Path.Combine(Folder, "COM1")) And File.Exists(Path.Combine(Folder, "SIM"))) And Now < until
            Thread.Sleep(50)
        End While
        Dim sim As Process = Start("mono", SimExe() & " controller " & Path.Combine(Folder, "SIM") & " units=" & Units & " type=" & UnitType)
        sim.StandardOutput.ReadLine()
        ' What the stand-in prints (the writes it received) is kept, and its output pipe never fills.
        Dim reader As New Thread(Sub()
                                     Dim line As String = sim.StandardOutput.ReadLine()
                                     While line IsNot Nothing
                                         SyncLock mSimOut
                                             mSimOut.Add(line)
                                         End SyncLock
                                         line = sim.StandardOutput.ReadLine()
                                     End While
                                 End Sub) With {.IsBackground = True}
        reader.Start()
        If Scale Then
            Start("socat", "pty,raw,echo=0,link=" & Path.Combine(Folder, "COM4") & " pty,raw,echo=0,link=" & Path.Combine(Folder, "SIM4"))
            While Not File.Exists(Path.Combine(Folder, "SIM4")) And Now < until.AddSeconds(10)
                Thread.Sleep(50)
            End While
            Start("mono", SimExe() & " scale " & Path.Combine(Folder, "SIM4")).StandardOutput.ReadLine()
        End If
    End Sub

    Private Function Start(ByVal Exe As String, ByVal Args As String) As Process
        Dim psi As New ProcessStartInfo(Exe, Args)
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        Dim p As Process = Process.Start(psi)
        mProcs.Add(p)
        Return p
    End Function

    ''' <summary>
    ''' The built stand-in under stubs/B310Sim, built first if it is not there yet.
    ''' </summary>
    Private Shared Function SimExe(<CallerFilePath> Optional ByVal Here As String = "") As String
        Dim simDir As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(Here), "..", "..", "stubs", "B310Sim"))
        Dim found As String() = Directory.GetFiles(simDir, "B310Sim.exe", SearchOption.AllDirectories)
        If found.Length = 0 Then
            Dim build As Process = Process.Start("dotnet", "build """ & Path.Combine(simDir, "B310Sim.vbproj") & """")
            build.WaitForExit()
            found = Directory.GetFiles(simDir, "B310Sim.exe", SearchOption.AllDirectories)
        End If
        Return """" & found(0) & """"
    End Function

    ''' <summary>The lines the controller stand-in printed after its start line, e.g. "unit 0 reg 313 = 5".</summary>
    Public Function SimOutput() As String()
        SyncLock mSimOut
            Return mSimOut.ToArray()
        End SyncLock
    End Function

    ''' <summary>True once Cond holds, polled every 100 ms for at most Seconds.</summary>
    Public Shared Function WaitFor(ByVal Cond As Func(Of Boolean), ByVal Seconds As Integer) As Boolean
        Dim until As Date = Now.AddSeconds(Seconds)
        While Not Cond() And Now < until
            Thread.Sleep(100)
        End While
        Return Cond()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each p As Process In mProcs
            Try
                If Not p.HasExited Then p.Kill()
            Catch
            End Try
        Next
    End Sub

End Class
