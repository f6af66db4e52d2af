Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices

Partial Module Module1

#Region " Display settings "

    ''' <summary>
    ''' Sequential layout with Pack:=1 places every field directly after the previous one with no
    ''' padding. Field order and types therefore fix the byte offsets that native display calls
    ''' read, and reordering or retyping any field shifts everything after it.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure DEVMODE
        ''' <summary>
        ''' The device name is spelled out as 32 separate Byte fields instead of an array. This
        ''' keeps the structure a flat block of value fields that marshals without per-field
        ''' conversion; the form name further down repeats the same pattern.
        ''' </summary>
        Dim DeviceName0 As Byte
        Dim DeviceName1 As Byte
        Dim DeviceName2 As Byte
        Dim DeviceName3 As Byte
        Dim DeviceName4 As Byte
        Dim DeviceName5 As Byte
        Dim DeviceName6 As Byte
        Dim DeviceName7 As Byte
        Dim DeviceName8 As Byte
        Dim DeviceName9 As Byte
        Dim DeviceName10 As Byte
        Dim DeviceName11 As Byte
        Dim DeviceName12 As Byte
        Dim DeviceName13 As Byte
        Dim DeviceName14 As Byte
        Dim DeviceName15 As Byte
        Dim DeviceName16 As Byte
        Dim DeviceName17 As Byte
        Dim DeviceName18 As Byte
        Dim DeviceName19 As Byte
        Dim DeviceName20 As Byte
        Dim DeviceName21 As Byte
        Dim DeviceName22 As Byte
        Dim DeviceName23 As Byte
        Dim DeviceName24 As Byte
        Dim DeviceName25 As Byte
        Dim DeviceName26 As Byte
        Dim DeviceName27 As Byte
        Dim DeviceName28 As Byte
        Dim DeviceName29 As Byte
        Dim DeviceName30 As Byte
        Dim DeviceName31 As Byte
        ''' <summary>
        ''' From here the Short and Integer fields follow the ANSI Win32 DEVMODE order, and Size
        ''' gives the byte length of this block to the callee.
        ''' </summary>
        Dim SpecVersion As Short
        Dim DrvVersion As Short
        Dim Size As Short
        Dim DriverExtra As Short
        Dim Fields As Integer
        Dim PosX As Integer
        Dim PosY As Integer
        Dim DisplayOrientation As Integer
        Dim DisplayFixedOutput As Integer
        Dim Color As Short
        Dim Duplex As Short
        Dim YResolution As Short
        Dim TTOption As Short
        Dim Collate As Short
        Dim FormName0 As Byte
        Dim FormName1 As Byte
        Dim FormName2 As Byte
        Dim FormName3 As Byte
        Dim FormName4 As Byte
        Dim FormName5 As Byte
        Dim FormName6 As Byte
        Dim FormName7 As Byte
        Dim FormName8 As Byte
        Dim FormName9 As Byte
        Dim FormName10 As Byte
        Dim FormName11 As Byte
        Dim FormName12 As Byte
        Dim FormName13 As Byte
        Dim FormName14 As Byte
        Dim FormName15 As Byte
        Dim FormName16 As Byte
        Dim FormName17 As Byte
        Dim FormName18 As Byte
        Dim FormName19 As Byte
        Dim FormName20 As Byte
        Dim FormName21 As Byte
        Dim FormName22 As Byte
        Dim FormName23 As Byte
        Dim FormName24 As Byte
        Dim FormName25 As Byte
        Dim FormName26 As Byte
        Dim FormName27 As Byte
        Dim FormName28 As Byte
        Dim FormName29 As Byte
        Dim FormName30 As Byte
        Dim FormName31 As Byte
        Dim LogPixels As Short
        Dim BitsperPel As Integer
        Dim PelsWidth As Integer
        Dim PelsHeight As Integer
        Dim DisplayFlags As Integer
        Dim DisplayFreq As Integer
        Dim ICMMethod As Integer
        Dim ICMIntent As Integer
        Dim MediaType As Integer
        Dim DitherType As Integer
        Dim Res1 As Integer
        Dim Res2 As Integer
        Dim PanWidth As Integer
        Dim PanHeight As Integer
    End Structure

#End Region

#Region " Structures and functions for setting the time "

    ''' <summary>
    ''' Holds one 64-bit identifier as two 32-bit halves, low part first.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure LUID
        Dim LowPart As Integer
        Dim HighPart As Integer
    End Structure

    ''' <summary>
    ''' Pairs a LUID with its 32-bit attribute flags, giving a 12-byte record under Pack:=1.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure LUID_AND_ATTRIBUTES
        Dim theLuid As LUID
        Dim Attributes As Integer
    End Structure

    ''' <summary>
    ''' The Win32 privilege list is flattened here: PrivilegeCount is followed by one inline LUID
    ''' and Attributes rather than an array. The structure therefore has room for exactly one
    ''' privilege entry, 16 bytes in total.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure TOKEN_PRIVILEGES
        Dim PrivilegeCount As Integer
        Dim theLuid As LUID
        Dim Attributes As Integer
    End Structure

#End Region

End Module
