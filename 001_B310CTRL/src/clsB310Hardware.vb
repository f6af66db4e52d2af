''' <summary>
''' Names of the analog I/O boards and of their device types, as the loop set-up screens pass them to
''' HdwModules and to the loops' Assign methods.
''' </summary>
Public Class clsB310Hardware

    ''' <summary>
    ''' HdwModules addresses of the analog boards; NoHdwMod means no module.
    ''' </summary>
    Public Enum HDWModules As Integer
        AnOutMod = clsB310HdwModule.ModuleType.AO
        AnInMod = 9
        NoHdwMod = 255
    End Enum

    ''' <summary>
    ''' Channel types of the analog output board (the loop's output type).
    ''' </summary>
    Public Enum AnOutDevices As Integer
        VSPump = clsB310Loop.OutType.VS05
        VSPump420 = clsB310Loop.OutType.VS420
    End Enum

    ''' <summary>
    ''' Channel types of the analog input board (the loop's input type).
    ''' </summary>
    Public Enum AnInDevices As Integer
        AnalogUser = clsB310Loop.InType.IsUserAnalog
    End Enum

End Class
