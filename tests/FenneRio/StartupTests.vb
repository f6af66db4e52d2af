' Runs the built program as a separate mono process against temporary C and D drive folders, then
' checks the files it leaves and the Windows calls it logs on stderr. It also loads the same
' executable as an assembly to call one of its methods directly. The update test seeds a tree
' under D:\UPDATE. It expects the files applied, the folder removed, and a commit and a shutdown
' call in place of opening the control program. With no update tree, the other test expects only
' the open. Each WinDrives block holds the drive folders and the WINDRIVES variable until it is
' disposed.
Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' FenneRio's two jobs, run as the built FenneRio.exe (Main ends with End), and BuildUnicodeArray's buffer check.
''' </summary>
Public Class StartupTests

    Private Shared ReadOnly Exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "FenneRio.exe")

    <Fact>
    Public Sub Update_CopiesDeletesCommitsAndReboots()
        Using d As New WinDrives()
            d.Put("C:\dorvonia\dorvonia.exe", "old")
            d.Put("C:\dorvonia\x.dll", "old")
            ' Of these three numbered files, the first two are expected gone after the update and
            ' the fourth kept.
            d.Put("D:\FENNERIO1.EXE") : d.Put("D:\FENNERIO2.EXE") : d.Put("D:\FENNERIO4.EXE")
            d.Put("D:\UPDATE\DRIVE_C\dorvonia\dorvonia.exe", "new")
            ' A leading dash marks a file to delete, so x.dll is removed from C and no -x.dll is
            ' copied over.
            d.Put("D:\UPDATE\DRIVE_C\dorvonia\-x.dll")
            d.Put("D:\UPDATE\DRIVE_C\dorvonia\Locked\CONTROL.DEF", "def")
            ' DRIVE_C and DRIVE_D map to the roots of C: and D:, so this file lands at
            ' D:\FENNERIO.EXE.
            d.Put("D:\UPDATE\DRIVE_D\FENNERIO.EXE", "fr")
            d.Put("D:\UPDATE\DRIVE_D\Active\DORVONIA.CFG", "cfg")

            ' The assertions below read the Windows calls the program made from this stderr text.
            Dim err As String = d.Run(Exe)

            Assert.Equal("new", File.ReadAllText(d.Real("C:\dorvonia\dorvonia.exe")))
            Assert.Equal("def", File.ReadAllText(d.Real("C:\dorvonia\Locked\CONTROL.DEF")))
            Assert.Equal("cfg", File.ReadAllText(d.Real("D:\Active\DORVONIA.CFG")))
            Assert.Equal("fr", File.ReadAllText(d.Real("D:\FENNERIO.EXE")))
            Assert.False(File.Exists(d.Real("C:\dorvonia\x.dll")))
            Assert.False(File.Exists(d.Real("C:\dorvonia\-x.dll")))
            Assert.False(File.Exists(d.Real("D:\FENNERIO1.EXE")))
            Assert.False(File.Exists(d.Real("D:\FENNERIO2.EXE")))
            Assert.True(File.Exists(d.Real("D:\FENNERIO4.EXE")))
            Assert.False(Directory.Exists(d.Real("D:\UPDATE")))
            Assert.Contains("EwfMgrOpenProtected \\.\C:", err)
            Assert.Contains("EwfMgrCommit", err)
            Assert.Contains("ExitWindowsEx flags=6", err)
            Assert.DoesNotContain("ShellExecute", err)
        End Using
    End Sub

    <Fact>
    Public Sub NoUpdate_OpensTheControlProgram()
        Using d As New WinDrives()
            Dim err As String = d.Run(Exe)

            ' No files were put on either drive, yet the program still opens the control program
            ' with empty parameters from its folder.
            Assert.Contains("ShellExecute open C:\dorvonia\dorvonia.exe params """" in C:\dorvonia\", err)
            Assert.DoesNotContain("ExitWindowsEx", err)
        End Using
    End Sub

    <Fact>
    Public Sub BuildUnicodeArray_BufferOneByteShort_IsLeftAsItWas()
        ' "\\.\C:" needs 6*2+2 = 14 bytes; bounds 0 to 12 give 13.
        Dim buf(12) As Byte
        ' Marks the buffer so the test can tell whether the method wrote into it.
        buf(0) = 7
        Dim shown As Integer = 0
        Using t As New Timer With {.Interval = 300}
            ' The message box runs its own loop on this thread, so the timer can count and close it.
            AddHandler t.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                       shown += 1
                                       f.Close()
                                   Next
                               End Sub
            t.Start()
            Dim args() As Object = {"\\.\C:", buf}
            ' buf is an array, so any write the method made into it would show in buf itself.
            Assembly.LoadFrom(Exe).GetType("FenneRio.Startup").GetMethod("BuildUnicodeArray").Invoke(Nothing, args)
        End Using

        ' Exactly one form was closed across the ticks: the message box the short buffer brings up
        ' before the method returns.
        Assert.Equal(1, shown)
        Assert.Equal(7, buf(0))
        Assert.All(buf.Skip(1), Sub(b) Assert.Equal(0, b))
    End Sub
End Class
