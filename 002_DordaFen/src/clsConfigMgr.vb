Imports System.IO

Public Class clsConfigMgr

   ''' <summary>
   ''' Path prefix that file names and the "*.dcf" pattern are appended to with no separator added,
   ''' so it must already end with a path separator to point inside the folder.
   ''' </summary>
   Private msDrvPath As String
   Private msRev As String = "Revision B"

   ''' <summary>
   ''' Each read rescans the folder, so the list always reflects the files present at that moment.
   ''' </summary>
   Public ReadOnly Property FileList() As String()
      Get
         Return BuildFileList()
      End Get
   End Property


   ''' <summary>
   ''' Returns Nothing rather than an empty array when no .dcf file matches, because TList is never
   ''' dimensioned.
   ''' </summary>
   Private Function BuildFileList() As String()
      Dim i As Integer = 0
      Dim FName As String
      Dim SearchStr As String = msDrvPath & "*.dcf"

      Dim TList() As String

      ' Dir with a pattern starts a search and Dir() with no argument continues it, returning an
      ' empty string when done; that search state is shared across the process, so any other Dir
      ' call inside this loop would disturb the enumeration.
      FName = Dir(SearchStr, vbNormal)
      Do While Len(FName)
         ReDim Preserve TList(i)

         TList(i) = FName

         i = i + 1

         FName = Dir()
      Loop

      Return TList
   End Function


   Public ReadOnly Property SWRevision() As String
      Get
         Return msRev
      End Get
   End Property


   Public Property SerialDriverPath() As String

      Get
         Return msDrvPath
      End Get

      Set(ByVal value As String)
         msDrvPath = value
      End Set
   End Property


   ''' <summary>
   ''' Returns one entry per "Name=" block in file order, with "" for parameters that fail the Mode
   ''' test, so indexes stay aligned with the file; returns Nothing for other protocols, and on a
   ''' read error returns whatever was built so far.
   ''' </summary>
   Public Function GetParamList(ByVal ConfigFile As String, ByVal Mode As Integer) As String()
      Dim nPtr As Integer
      Dim Cnt As Integer
      Dim NamePtr As Integer
      Dim TList() As String = Nothing
      Dim Cmd As Boolean
      Dim Req As Boolean
      Dim Ptr As Integer
      Dim SubStr As String
      Dim Protocol As String
      Dim TStr As String
      '  Mode 0= Readable items
      '  Mode 1= Writable items
      '  Mode 2= Both read and write items.
      Try

         TStr = msDrvPath & ConfigFile
         Dim SR As New StreamReader(TStr)
         SubStr = SR.ReadToEnd
         SR.Close()

         Protocol = ""

         nPtr = InStr(SubStr, "Protocol=")
         ' If "Protocol=" is found at position 5, Right keeps Len - 13 characters, dropping
         ' everything through the nine-character key.
         If nPtr > 0 Then
            SubStr = Right(SubStr, Len(SubStr) - (nPtr + 8))
            Ptr = InStr(SubStr, Chr(13))
            ' With no carriage return after the value, Protocol stays "" and the file is rejected
            ' below.
            If Ptr > 1 Then
               Protocol = Left(SubStr, Ptr - 1)
            End If
            If Protocol <> "ASCII" And Protocol <> "Modbus" Then
               Exit Try
            Else
               nPtr = InStr(SubStr, "Name=")
               While nPtr > 0
                  Req = False
                  Cmd = False
                  SubStr = Right(SubStr, Len(SubStr) - (nPtr + 4))
                  Ptr = InStr(SubStr, Chr(13))
                  ' A block whose name is empty or not followed by a carriage return is skipped
                  ' and adds no entry.
                  If Ptr > 1 Then
                     ' TStr is limited to the text between this name line and the next "Name=", so
                     ' key searches only see this parameter's settings.
                     NamePtr = InStr(SubStr, "Name=")
                     If NamePtr = 0 Then
                        TStr = Mid(SubStr, Ptr + 1, Len(SubStr) - Ptr)
                     Else
                        TStr = Mid(SubStr, Ptr + 1, NamePtr - Ptr)
                     End If
                     If Protocol = "ASCII" Then
                        nPtr = InStr(TStr, "ReqString=")
                        If nPtr > 0 Then
                           ' A key counts only when its value is non-empty, meaning the character
                           ' after the ten-character key is not a carriage return.
                           If Not (Mid(TStr, nPtr + 10, 1) = Chr(13)) Then
                              Req = True
                           End If
                        End If
                        nPtr = InStr(TStr, "CmdString=")
                        If nPtr > 0 Then
                           If Not (Mid(TStr, nPtr + 10, 1) = Chr(13)) Then
                              Cmd = True
                           End If
                        End If
                     Else
                        nPtr = InStr(TStr, "ReqAddress=")
                        If nPtr > 0 Then
                           If Not (Mid(TStr, nPtr + 11, 1) = Chr(13)) Then
                              Req = True
                           End If
                        End If
                        nPtr = InStr(TStr, "CmdAddress=")
                        If nPtr > 0 Then
                           If Not (Mid(TStr, nPtr + 11, 1) = Chr(13)) Then
                              Cmd = True
                           End If
                        End If
                     End If

                     ReDim Preserve TList(Cnt)
                     ' Mode 2 requires both a request and a command value.
                     If (Mode = 0 And Req) Or (Mode = 1 And Cmd) Or (Mode = 2 And Req And Cmd) Then
                        TList(Cnt) = Left(SubStr, Ptr - 1)
                     Else
                        TList(Cnt) = ""
                     End If
                     Cnt = Cnt + 1
                  End If
                  nPtr = InStr(SubStr, "Name=")
               End While

               GetParamList = TList

            End If
         End If
      Catch ex As Exception
         GetParamList = TList
      End Try

   End Function


   ''' <summary>
   ''' No error handling here, so a missing file raises to the caller; an absent "DriverID=" key or
   ''' a value with no terminating carriage return returns Nothing.
   ''' </summary>
   Public Function GetDriverID(ByVal ConfigFile As String) As String
      Dim nPtr As Integer
      Dim Ptr As Integer
      Dim TStr As String
      Dim SubStr As String
      Dim TmpPath As String

      TmpPath = msDrvPath & ConfigFile
      Dim SR As New StreamReader(TmpPath)
      SubStr = SR.ReadToEnd
      SR.Close()

      nPtr = InStr(SubStr, "DriverID=")
      If nPtr > 0 Then
         SubStr = Right(SubStr, Len(SubStr) - (nPtr + 8))
         Ptr = InStr(SubStr, Chr(13))
         If Ptr > 1 Then
            TStr = Left(SubStr, Ptr - 1)
            Return TStr
         End If
      End If

   End Function

End Class
