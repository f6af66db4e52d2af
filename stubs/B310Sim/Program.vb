' Stand-in for the devices on the program's serial lines: the B310 controller units (Modbus RTU on
' COM1, the wire contract written at the top of 001 clsB310ControlBus.vb), the GSE scale (clsGSEScale)
' and a serial probe (clsSerialDevice, ASCII or Modbus). It answers on the far end of a socat pty pair:
'   mono B310Sim.exe controller <device> [units=1..4] [type=0..3]
'   mono B310Sim.exe scale <device> [addr=0..31] [load=12.5]
'   mono B310Sim.exe probe <device> ascii|modbus [value=7.0] [addr=1] [cmd=SP]
Module Program
    Function Main(ByVal Args() As String) As Integer
        If Args.Length < 2 Then
            Console.Error.WriteLine("usage: B310Sim controller|scale|probe <serial device> [options]")
            Return 2
        End If
        Dim sMode As String = Args(0).ToLower()
        Dim oPort As New SimPort(Args(1))
        Select Case sMode
            Case "controller"
                Dim iUnits As Integer = Math.Max(1, Math.Min(4, CInt(GetOption(Args, "units", "1"))))
                Dim iType As Integer = Math.Max(0, Math.Min(3, CInt(GetOption(Args, "type", "2"))))
                Console.WriteLine("B310 controller stand-in: " & iUnits & " unit(s), type " & iType & " on " & Args(1))
                Dim oCtrl As New ControllerSim(oPort, iUnits, iType)
                oCtrl.Serve()
            Case "scale"
                Console.WriteLine("GSE scale stand-in on " & Args(1))
                Dim oScale As New ScaleSim(oPort, CInt(GetOption(Args, "addr", "-1")), ParseSingle(GetOption(Args, "load", "12.5")))
                oScale.Serve()
            Case "probe"
                Dim bModbus As Boolean = Args.Length > 2 AndAlso Args(2).ToLower() = "modbus"
                Console.WriteLine("Serial probe stand-in (" & If(bModbus, "modbus", "ascii") & ") on " & Args(1))
                Dim oProbe As New ProbeSim(oPort, ParseSingle(GetOption(Args, "value", "7.0")), CInt(GetOption(Args, "addr", "1")), GetOption(Args, "cmd", "SP"))
                If bModbus Then oProbe.Serve() Else oProbe.ServeAscii()
            Case Else
                Console.Error.WriteLine("unknown mode " & Args(0))
                Return 2
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' Value of a "name=value" argument, or the default.
    ''' </summary>
    Private Function GetOption(ByVal Args() As String, ByVal Name As String, ByVal DefValue As String) As String
        For i As Integer = 2 To Args.Length - 1
            If Args(i).ToLower().StartsWith(Name & "=") Then Return Args(i).Substring(Name.Length + 1)
        Next
        Return DefValue
    End Function

    Private Function ParseSingle(ByVal Text As String) As Single
        Return Single.Parse(Text, Globalization.CultureInfo.InvariantCulture)
    End Function
End Module
