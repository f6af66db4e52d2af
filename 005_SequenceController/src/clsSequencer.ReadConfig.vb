Option Explicit On

Imports System.Xml

Partial Public Class clsSequencer

    ''' <summary>
    ''' Phase numbers of the sterilize sequence as the main screen's phase diagram names them.
    ''' </summary>
    Public Enum ContSeqPhase
        FIL = 1         ' Growth
        CIP = 2         ' Drain
        B2R = 3         ' Heat A
        PUS = 4         ' Heat B
        SIP = 5         ' Steril
        R2B = 6         ' Cool A
        FPU = 7         ' Cool B
    End Enum

    ''' <summary>
    ''' Loads the outputs, the phases and the saved phase number from a file in the format that
    ''' WriteSeqConfig writes, and remembers the file so that later state changes are saved back
    ''' to it. A file that cannot be read, or that lists no outputs or no phases, leaves mOutputs or
    ''' mPhases Nothing.
    ''' </summary>
    Private Sub ReadSeqConfig(ByVal SeqCfgFile As String)
        Dim doc As New XmlDocument
        Dim root As XmlNode
        Dim sect As XmlNode
        Dim node As XmlNode
        Dim pattern As XmlNode
        Dim NumOuts As Integer
        Dim NumPhases As Integer
        Dim N As Integer
        Dim D As Integer

        Try
            Using SR As New System.IO.StreamReader(SeqCfgFile)
                doc.Load(SR)
            End Using
        Catch ex As Exception
            Exit Sub
        End Try

        mSeqFile = SeqCfgFile
        root = doc.DocumentElement

        sect = root.SelectSingleNode("OUTPUTLIST")
        If Not sect Is Nothing Then NumOuts = CInt(NumItem(sect, "NumOutputs"))
        If NumOuts > 0 Then
            ReDim mOutputs(NumOuts - 1)
            For N = 0 To NumOuts - 1
                mOutputs(N) = New clsOutputCtrl
                node = sect.SelectSingleNode("Output" & CStr(N + 1))
                If Not node Is Nothing Then
                    With mOutputs(N)
                        .Name = ItemValue(node, "OutName")
                        .OutMod = CInt(NumItem(node, "Module"))
                        .OutDev = CInt(NumItem(node, "Device"))
                        .CtrlLoop = CInt(NumItem(node, "CtrlLp"))
                        .CtrlSP = NumItem(node, "CtrlSP")
                        .Period = CInt(NumItem(node, "Period"))
                    End With
                End If
            Next
        End If

        sect = root.SelectSingleNode("PHASELIST")
        If Not sect Is Nothing Then NumPhases = CInt(NumItem(sect, "NumPhases"))
        If NumPhases > 0 Then
            ReDim mPhases(NumPhases - 1)
            For N = 0 To NumPhases - 1
                mPhases(N) = New clsPhase(NumOuts)
                node = sect.SelectSingleNode("Phase" & CStr(N + 1))
                If Not node Is Nothing Then
                    With mPhases(N)
                        .Name = ItemValue(node, "PhaseName")
                        .PhaseTime = CInt(NumItem(node, "PhaseTime"))
                        .TrigLoop = CInt(NumItem(node, "TriggerLoop"))
                        .TrigValue = NumItem(node, "TriggerValue")
                        .TrigMode = ItemValue(node, "TriggerMode")
                        .NextPhase = CInt(NumItem(node, "NextPhase"))
                        .AbortPhase = CInt(NumItem(node, "AbortPhase"))
                        pattern = node.SelectSingleNode("OutputPattern")
                        If Not pattern Is Nothing Then
                            For D = 1 To NumOuts
                                .OutMode(D) = ItemValue(pattern, "OutMode" & CStr(D))
                                .OutPct(D) = NumItem(pattern, "OutPct" & CStr(D))
                            Next
                        End If
                    End With
                End If
            Next
        End If

        sect = root.SelectSingleNode("STATUS")
        If Not sect Is Nothing Then
            If IsNumeric(ItemValue(sect, "CurrentPhase")) Then mPhaseNum = CInt(ItemValue(sect, "CurrentPhase"))
        End If

    End Sub

    ''' <summary>
    ''' The value attribute of the item element with the given key, or "" when there is none.
    ''' </summary>
    Private Function ItemValue(ByVal node As XmlNode, ByVal key As String) As String
        Dim item As XmlNode = node.SelectSingleNode("item[@key='" & key & "']")
        If item Is Nothing OrElse item.Attributes("value") Is Nothing Then Return ""
        Return item.Attributes("value").Value
    End Function

    ''' <summary>
    ''' A numeric item as written by CStr; 0 when absent or not a number.
    ''' </summary>
    Private Function NumItem(ByVal node As XmlNode, ByVal key As String) As Single
        Dim s As String = ItemValue(node, key)
        If IsNumeric(s) Then Return CSng(s)
        Return 0
    End Function

End Class
