' Stand-in for WMI (System.Management) on the Windows host: Mono's own System.Management throws
' NotImplementedException on every query. Only the members the program calls are here, and the three WMI classes
' it asks for, answered from this machine:
'   Win32_USBControllerDevice       the USB devices under /sys/bus/usb/devices (Dependent: the device's object path)
'   Win32_PnPEntity                 the same devices: DeviceID USB\VID_vvvv&PID_pppp\serial, Name and Description
'                                   (the product string), Manufacturer
'   Win32_NetworkAdapterConfiguration  the network adapters that are up (not the loopback) with an IPv4 address:
'                                   IPEnabled, IPAddress, IPSubnet, DefaultIPGateway (Nothing when there is none)
' A query is "SELECT * FROM <class> [WHERE <property> = <'text'|True|False>]"; another class throws
' ManagementException "Invalid class" as WMI does.
<Assembly: System.Reflection.AssemblyVersion("4.0.0.0")>

Namespace System.Management

    Public Class ManagementException
        Inherits SystemException
        Public Sub New(ByVal Message As String)
            MyBase.New(Message)
        End Sub
    End Class

    ''' <summary>One WMI object: its properties by name.</summary>
    Public Class ManagementBaseObject
        Implements IDisposable
        Friend ReadOnly Props As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Default Public ReadOnly Property Item(ByVal propertyName As String) As Object
            Get
                If Not Props.ContainsKey(propertyName) Then Throw New ManagementException("Not found")
                Return Props(propertyName)
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class ManagementObject
        Inherits ManagementBaseObject
    End Class

    Public Class ManagementObjectCollection
        Implements IDisposable
        Private ReadOnly mItems As List(Of ManagementObject)

        Friend Sub New(ByVal Items As List(Of ManagementObject))
            mItems = Items
        End Sub

        Public Function GetEnumerator() As ManagementObjectEnumerator
            Return New ManagementObjectEnumerator(mItems)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        Public Class ManagementObjectEnumerator
            Implements IDisposable
            Private ReadOnly mItems As List(Of ManagementObject)
            Private mIndex As Integer = -1

            Friend Sub New(ByVal Items As List(Of ManagementObject))
                mItems = Items
            End Sub

            Public Function MoveNext() As Boolean
                mIndex += 1
                Return mIndex < mItems.Count
            End Function

            Public ReadOnly Property Current As ManagementBaseObject
                Get
                    Return mItems(mIndex)
                End Get
            End Property

            Public Sub Dispose() Implements IDisposable.Dispose
            End Sub
        End Class
    End Class

    Public Class ManagementObjectSearcher
        Implements IDisposable
        Private ReadOnly mQuery As String

        Public Sub New(ByVal queryString As String)
            mQuery = queryString
        End Sub

        ''' <summary>The scope (root\CIMV2, the namespace of the three classes) is not looked at.</summary>
        Public Sub New(ByVal scope As String, ByVal queryString As String)
            mQuery = queryString
        End Sub

        Public Function [Get]() As ManagementObjectCollection
            Dim m As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(mQuery,
                "^\s*SELECT\s+\*\s+FROM\s+(\w+)(?:\s+WHERE\s+(\w+)\s*=\s*('(?:[^'\\]|\\.)*'|\w+))?\s*$",
                Text.RegularExpressions.RegexOptions.IgnoreCase)
            If Not m.Success Then Throw New ManagementException("Invalid query")
            Dim all As List(Of ManagementObject)
            Select Case m.Groups(1).Value.ToLower()
                Case "win32_usbcontrollerdevice", "win32_pnpentity" : all = UsbDevices(m.Groups(1).Value.ToLower() = "win32_pnpentity")
                Case "win32_networkadapterconfiguration" : all = Adapters()
                Case Else : Throw New ManagementException("Invalid class")
            End Select
            If m.Groups(2).Success Then
                ' A WQL string literal escapes with \ ('USB\\VID_...' is USB\VID_...).
                Dim want As String = m.Groups(3).Value
                If want.StartsWith("'") Then want = Text.RegularExpressions.Regex.Replace(want.Substring(1, want.Length - 2), "\\(.)", "$1")
                all = all.Where(Function(o) o.Props.ContainsKey(m.Groups(2).Value) AndAlso String.Equals(CStr(o.Props(m.Groups(2).Value)), want, StringComparison.OrdinalIgnoreCase)).ToList()
            End If
            Return New ManagementObjectCollection(all)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        ''' <summary>The USB devices of this machine, as Win32_PnPEntity or as their Win32_USBControllerDevice link.</summary>
        Private Shared Function UsbDevices(ByVal AsEntity As Boolean) As List(Of ManagementObject)
            Dim res As New List(Of ManagementObject)
            If Not Directory.Exists("/sys/bus/usb/devices") Then Return res
            For Each d As String In Directory.GetDirectories("/sys/bus/usb/devices")
                If Not File.Exists(Path.Combine(d, "idVendor")) Then Continue For
                Dim id As String = "USB\VID_" & Attr(d, "idVendor").ToUpper() & "&PID_" & Attr(d, "idProduct").ToUpper() & "\" & If(Attr(d, "serial"), Path.GetFileName(d))
                Dim o As New ManagementObject
                If AsEntity Then
                    o.Props("DeviceID") = id
                    o.Props("Name") = Attr(d, "product")
                    o.Props("Description") = Attr(d, "product")
                    o.Props("Manufacturer") = Attr(d, "manufacturer")
                Else
                    o.Props("Dependent") = "\\" & Environment.MachineName & "\root\cimv2:Win32_PnPEntity.DeviceID=""" & id.Replace("\", "\\") & """"
                End If
                res.Add(o)
            Next
            Return res
        End Function

        Private Shared Function Attr(ByVal Dev As String, ByVal Name As String) As String
            Dim f As String = Path.Combine(Dev, Name)
            If Not File.Exists(f) Then Return Nothing
            Return File.ReadAllText(f).Trim()
        End Function

        ''' <summary>The adapters of this machine that are up and have an IPv4 address (not the loopback).</summary>
        Private Shared Function Adapters() As List(Of ManagementObject)
            Dim res As New List(Of ManagementObject)
            For Each n As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
                If n.OperationalStatus <> OperationalStatus.Up OrElse n.NetworkInterfaceType = NetworkInterfaceType.Loopback Then Continue For
                Dim ip As IPInterfaceProperties = n.GetIPProperties()
                Dim v4 As List(Of UnicastIPAddressInformation) = ip.UnicastAddresses.Where(Function(a) a.Address.AddressFamily = AddressFamily.InterNetwork).ToList()
                If v4.Count = 0 Then Continue For
                Dim gw As String() = ip.GatewayAddresses.Where(Function(g) g.Address.AddressFamily = AddressFamily.InterNetwork).Select(Function(g) g.Address.ToString()).ToArray()
                Dim o As New ManagementObject
                o.Props("IPEnabled") = True
                o.Props("IPAddress") = v4.Select(Function(a) a.Address.ToString()).ToArray()
                o.Props("IPSubnet") = v4.Select(Function(a) If(a.IPv4Mask Is Nothing, "0.0.0.0", a.IPv4Mask.ToString())).ToArray()
                o.Props("DefaultIPGateway") = If(gw.Length = 0, Nothing, gw)
                res.Add(o)
            Next
            Return res
        End Function
    End Class

End Namespace
