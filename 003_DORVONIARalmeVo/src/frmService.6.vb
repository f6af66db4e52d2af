Option Explicit On 
Option Strict On

Partial Public Class frmService
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    ''' <summary>
    ''' Pump tags are set after InitializeComponent because the buttons are created there; any
    ''' earlier reference to them would throw. This also overwrites any Tag set in the designer.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The match is exact and case-sensitive, so any other system type, including an empty one,
        ' gets the second numbering.
        If gSystemType = "Alpha" Then
            ' Each pump's On and Off buttons share one Tag, so both buttons of a pair name the
            ' same output. Change them together or the pair will drive two different outputs.
            btnP1Off.Tag = 4
            btnP1On.Tag = 4
            btnP2Off.Tag = 5
            btnP2On.Tag = 5
            btnP3Off.Tag = 6
            btnP3On.Tag = 6
        Else
            ' The pumps stay consecutive and in order, P1 to P3, in both layouts: 4, 5, 6 here and
            ' 1024, 1025, 1026 below. Keep that order if a model is added.
            btnP1Off.Tag = 1024
            btnP1On.Tag = 1024
            btnP2Off.Tag = 1025
            btnP2On.Tag = 1025
            btnP3Off.Tag = 1026
            btnP3On.Tag = 1026
        End If
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' This is only true when Dispose is called directly rather than from the finalizer, so the
        ' component list is released only then.
        If disposing Then
            ' The component list is created by the designer and can be Nothing, so it is checked
            ' before it is disposed.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base class is released on both paths, whatever the value of disposing.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer

#End Region
End Class
