' Test helper: runs one Public Shared Sub of the test assembly in a process of its own, for the jobs whose program
' ends itself (End) or keeps its main window open, and then ends:
'   mono Child.exe <test assembly> <type> <sub>
' The test assembly's references (DORVONIA.exe ...) load from its own folder.
Module Program
    <STAThread>
    Sub Main(ByVal Args() As String)
        Dim dir As String = IO.Path.GetDirectoryName(IO.Path.GetFullPath(Args(0)))
        AddHandler AppDomain.CurrentDomain.AssemblyResolve,
            Function(s, e)
                For Each ext As String In {".dll", ".exe"}
                    Dim f As String = IO.Path.Combine(dir, New Reflection.AssemblyName(e.Name).Name & ext)
                    If IO.File.Exists(f) Then Return Reflection.Assembly.LoadFrom(f)
                Next
                Return Nothing
            End Function
        Reflection.Assembly.LoadFrom(Args(0)).GetType(Args(1), True).GetMethod(Args(2)).Invoke(Nothing, Nothing)
        Environment.Exit(0)
    End Sub
End Module
