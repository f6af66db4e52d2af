' Reads driver configuration files (.dcf) from the folder in SerialDriverPath and pulls values out
' of their plain "Key=value" text lines. BuildFileList lists the files, GetParamList returns the
' parameter names a file defines and GetDriverID returns the file's DriverID value. The path must
' be set before any of these is used, because it is joined directly to each file name.
Option Strict Off
Option Explicit On

Public Class clsConfigMgr
    ''' <summary>
    ''' Directory prefix joined directly to file names, so it must end with a path separator.
    ''' </summary>
    Dim msDrvPath As String
    Dim msRev As String

    ReadOnly Property FileList() As String()
        Get
            FileList = BuildFileList()
        End Get
    End Property

    Private Function BuildFileList() As String()
        Dim i As Integer
        Dim sFileName As String
        Dim sPath As String
        Dim sFileList() As String

        i = 0
        sPath = msDrvPath & "*.dcf"
        ' Dir with a pattern starts a new search, and each Dir() call with no arguments returns
        ' the next match. An empty name ends the loop.
        sFileName = Dir(sPath)
        Do While Len(sFileName)
            ReDim Preserve sFileList(i)
            sFileList(i) = sFileName
            i = i + 1
            sFileName = Dir()
        Loop
        ' If no file matches, the array is never sized and Nothing is returned.
        Return sFileList
    End Function
    ReadOnly Property SWRevision() As String
        Get
            Return msRev
        End Get
    End Property

    Property SerialDriverPath() As String
        Get
            Return msDrvPath
        End Get
        Set(ByVal Value As String)
            msDrvPath = Value
        End Set
    End Property

    ''' <summary>
    ''' Mode 0 keeps entries with a request, mode 1 keeps entries with a command, and mode 2 keeps
    ''' entries that have both.
    ''' </summary>
    Public Function GetParamList(ByVal ConfigFile As String, _
        ByVal Mode As Integer) As String()
        Dim sParamList() As String, n As Integer, sNewLine As String, i As Integer
        Dim nCount As Integer = 0
        Dim sRequest As Boolean, sCommand As Boolean
        Dim sFileName As String
        Dim sFileText As String
        Dim sProtocol As String

        Try
            sFileName = msDrvPath & ConfigFile
            Dim sr As New IO.StreamReader(sFileName)
            sFileText = sr.ReadToEnd
            sr.Close()
            sProtocol = ""
            sRequest = False
            sCommand = False
            i = InStr(sFileText, "Protocol=")
            If i > 0 Then
                ' Keeps only the text after "Protocol=", which is nine characters long. For
                ' example, with i = 1 the first 9 characters are dropped.
                sFileText = Right(sFileText, Len(sFileText) - (i + 8))
                n = InStr(sFileText, vbCr)
                If n > 1 Then
                    sProtocol = Left(sFileText, n - 1)
                End If
                ' Any other protocol, or a value line with no carriage return, returns Nothing.
                If (sProtocol <> "ASCII") And (sProtocol <> "Modbus") Then
                    Return sParamList
                End If
            Else
                Return sParamList
            End If
            i = InStr(sFileText, "Name=")
            Do While i > 0
                sRequest = False
                sCommand = False
                ' Same cut as above for the five-character "Name=". The entry name is the text
                ' before the next carriage return.
                sFileText = Right(sFileText, Len(sFileText) - (i + 4))
                n = InStr(sFileText, vbCr)
                Dim z As Integer
                If n > 1 Then
                    z = InStr(sFileText, "Name=")
                    If z = 0 Then
                        ' The entry's block runs from the end of its name line up to the next
                        ' "Name=", or to the end of the text for the last entry.
                        sNewLine = Mid(sFileText, n + 1, Len(sFileText) - n)
                    Else
                        sNewLine = Mid(sFileText, n + 1, z - n)
                    End If
                    If sProtocol = "ASCII" Then
                        z = InStr(sNewLine, "ReqString=")
                        If z > 0 Then
                            ' The key counts only if its value is not empty, meaning the character
                            ' right after "=" is not a carriage return.
                            If Mid(sNewLine, z + 10, 1) <> vbCr Then
                                sRequest = True
                            End If
                        End If
                        z = InStr(sNewLine, "CmdString=")
                        If z > 0 Then
                            If Mid(sNewLine, z + 10, 1) <> vbCr Then
                                sCommand = True
                            End If
                        End If
                    Else
                        z = InStr(sNewLine, "ReqAddress=")
                        If z > 0 Then
                            If Mid(sNewLine, z + 11, 1) <> vbCr Then
                                sRequest = True
                            End If
                        End If
                        z = InStr(sNewLine, "CmdAddress=")
                        If z > 0 Then
                            If Mid(sNewLine, z + 11, 1) <> vbCr Then
                                sCommand = True
                            End If
                        End If
                    End If
                    ' Each entry with a non-empty name gets a slot. Entries that fail the mode
                    ' test get "", so slot positions still match the order of the entries.
                    ReDim Preserve sParamList(nCount)
                    If ((Mode = 0) And (sRequest = True)) Or ((Mode = 1) And (sCommand = True)) Or ((Mode = 2) And (sRequest = True) And (sCommand = True)) Then
                        sParamList(nCount) = Left(sFileText, n - 1)
                    Else
                        sParamList(nCount) = ""
                    End If
                    nCount = nCount + 1
                End If
                i = InStr(sFileText, "Name=")
            Loop
            Return sParamList
        Catch ex As Exception
            ' Any failure, such as a missing file, returns the entries collected so far, or
            ' Nothing.
            Return sParamList
        End Try
    End Function

    ''' <summary>
    ''' Same search as the protocol lookup. Returns Nothing when the key or its trailing carriage
    ''' return is absent. File errors are not caught here.
    ''' </summary>
    Public Function GetDriverID(ByVal ConfigFile As String) As String
        Dim z As String, y As Integer, x As Integer, DriverID As String
        z = msDrvPath & ConfigFile
        Dim sr As New IO.StreamReader(z)
        DriverID = sr.ReadToEnd
        sr.Close()
        y = InStr(DriverID, "DriverID=")
        If y > 0 Then
            DriverID = Right(DriverID, Len(DriverID) - (y + 8))
            x = InStr(DriverID, vbCr)
            If x > 1 Then
                GetDriverID = Left(DriverID, x - 1)
            End If
        End If
    End Function
    Public Sub New()
        msRev = "Revision B"
    End Sub

End Class
