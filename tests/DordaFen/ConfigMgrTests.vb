' Checks how clsConfigMgr reads serial driver files from a folder: which files it lists, the
' driver ID it reads and the parameter names it offers for each mode. Each test writes its own
' files into a fresh temporary folder through DriverFolder and points SerialDriverPath at it.
Imports DordaFen

''' <summary>
''' clsConfigMgr as frmAddLoop uses it: the driver files of a folder, a driver's ID and its
''' parameter lists by mode.
''' </summary>
Public Class ConfigMgrTests

    ''' <summary>
    ''' Files holds name and content pairs. An odd count throws at Files(i + 1), and no arguments
    ''' give an empty folder. The GUID name keeps runs apart.
    ''' </summary>
    Private Shared Function DriverFolder(ByVal ParamArray Files() As String) As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "dcf" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        For i As Integer = 0 To Files.Length - 1 Step 2
            ' Driver files use CR line ends, as the readers search for Chr(13).
            File.WriteAllText(Path.Combine(folder, Files(i)), Files(i + 1).Replace(vbLf, vbCr))
        Next
        ' The path is returned with a trailing separator.
        Return folder & Path.DirectorySeparatorChar
    End Function

    ''' <summary>
    ''' Param0 has only a request, Param1 only a command and Param2 both, so each mode keeps a
    ''' different set.
    ''' </summary>
    Private Const Balance As String =
        "[Comm Parameters]" & vbLf & "CommSettings=9600,8,1,N" & vbLf &
        "[Driver]" & vbLf & "DriverID=Test Balance" & vbLf & "Protocol=ASCII" & vbLf &
        "[Param0]" & vbLf & "Name=Weight" & vbLf & "ReqString=W" & vbLf & "CmdString=" & vbLf &
        "[Param1]" & vbLf & "Name=Tare" & vbLf & "ReqString=" & vbLf & "CmdString=T" & vbLf &
        "[Param2]" & vbLf & "Name=Rate" & vbLf & "ReqString=R" & vbLf & "CmdString=S" & vbLf

    <Fact>
    Public Sub ListsDriverFilesWithTheirIDs()
        Dim cfg As New clsConfigMgr
        cfg.SerialDriverPath = DriverFolder("balance.dcf", Balance, "notes.txt", "x")

        Dim files As String() = cfg.FileList

        ' notes.txt is left out, so only .dcf files are listed.
        Assert.Equal(New String() {"balance.dcf"}, files)
        Assert.Equal("Test Balance", cfg.GetDriverID(files(0)))
    End Sub

    <Fact>
    Public Sub ParamListKeepsPositionsAndFiltersByMode()
        ' Rate keeps its ASCII strings and gets no addresses, so in the Modbus file it drops out
        ' of both modes.
        Dim modbus As String = Balance.Replace("Protocol=ASCII", "Protocol=Modbus").
            Replace("ReqString=W", "ReqAddress=40001").Replace("CmdString=T", "CmdAddress=40010")
        Dim cfg As New clsConfigMgr
        ' Only the Protocol line contains ASCII, so p.dcf differs from a.dcf just in its protocol.
        cfg.SerialDriverPath = DriverFolder("a.dcf", Balance, "m.dcf", modbus, "p.dcf", Balance.Replace("ASCII", "SSpH"))

        ' Mode 0 keeps names with a request, mode 1 names with a command and mode 2 only names
        ' with both. Blanks hold the other positions.
        Assert.Equal(New String() {"Weight", "", "Rate"}, cfg.GetParamList("a.dcf", 0))
        Assert.Equal(New String() {"", "Tare", "Rate"}, cfg.GetParamList("a.dcf", 1))
        Assert.Equal(New String() {"", "", "Rate"}, cfg.GetParamList("a.dcf", 2))
        ' Modbus drivers are judged by their register addresses instead of the ASCII strings.
        Assert.Equal(New String() {"Weight", "", ""}, cfg.GetParamList("m.dcf", 0))
        Assert.Equal(New String() {"", "Tare", ""}, cfg.GetParamList("m.dcf", 1))
        ' Other protocols have no parameter list.
        Assert.Null(cfg.GetParamList("p.dcf", 0))
    End Sub

    <Fact>
    Public Sub MissingDriverFile()
        Dim cfg As New clsConfigMgr
        cfg.SerialDriverPath = DriverFolder()

        ' An empty folder gives Nothing, not an empty array.
        Assert.Null(cfg.FileList)
        Assert.Null(cfg.GetParamList("gone.dcf", 0))
        Assert.Throws(Of FileNotFoundException)(Function() cfg.GetDriverID("gone.dcf"))
    End Sub

End Class
