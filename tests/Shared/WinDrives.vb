' WINDRIVES, like the working folder the bus tests set, belongs to the whole test process: tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A temporary folder holding drives C and D for the Windows host stand-in (stubs/winhost.c), which maps
''' "C:\..." and "D:\..." to $WINDRIVES/C/... and $WINDRIVES/D/.... While it lives, WINDRIVES points at it, for
''' this process and the programs it starts.
''' </summary>
Public Class WinDrives
    Implements IDisposable

    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "windrives-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly mOld As String = Environment.GetEnvironmentVariable("WINDRIVES")

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(Root, "C"))
        Directory.CreateDirectory(Path.Combine(Root, "D"))
        Environment.SetEnvironmentVariable("WINDRIVES", Root)
    End Sub

    ''' <summary>Where a Windows path such as "D:\UPDATE\a.dll" lies on this machine.</summary>
    Public Function Real(winPath As String) As String
        Return Path.Combine(Root, winPath.Substring(0, 1), winPath.Substring(3).Replace("\"c, "/"c))
    End Function

    ''' <summary>Writes a file at a Windows path, making its folders.</summary>
    Public Sub Put(winPath As String, Optional text As String = "")
        Directory.CreateDirectory(Path.GetDirectoryName(Real(winPath)))
        File.WriteAllText(Real(winPath), text)
    End Sub

    ''' <summary>Runs a program under mono, waits for it and returns what it wrote on stderr.</summary>
    Public Function Run(exe As String, Optional timeoutMs As Integer = 60000) As String
        Dim psi As New ProcessStartInfo("mono", """" & exe & """") With {.UseShellExecute = False, .RedirectStandardError = True}
        Using p As Process = Process.Start(psi)
            Dim err As String = p.StandardError.ReadToEnd()
            Assert.True(p.WaitForExit(timeoutMs), exe & " did not end")
            Return err
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("WINDRIVES", mOld)
        Directory.Delete(Root, True)
    End Sub
End Class
