Imports System.Threading
Imports System.Resources
Imports B310CTRL.Devices
Imports SequenceController.QUAVOVEXCommandCollection
Imports SequenceController

Imports System
Imports System.Management
Imports SerialControllerDriver
Imports SerialControllerDriver.SerialEZDriver
Imports SerialControllerDriver.SerialEZDriver.Instrument
Imports SerialControllerDriver.SerialEZDriver.Instrument.EZStepperGateway
Imports B310CTRL.LoaderDevice



Partial Public Class Formcolor
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

End Class
