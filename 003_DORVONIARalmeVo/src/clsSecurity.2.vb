''' <summary>
''' Keeps user accounts in a VB Collection keyed by the upper-cased name, so lookups ignore case,
''' and saves them as 64-byte records that clsUserInfo produces and parses. The constructor loads
''' the record file if it exists and turns security on. Otherwise it seeds an Admin account, makes
''' it the current user and leaves security off. AddUser, RemoveUser and ChangePermissionLevel each
''' rewrite the whole file after changing the collection. Logon and LogOff set the current user that
''' the Enabled setter checks, and a Service account is added whenever construction or re-enabling
''' finds it missing.
''' </summary>
Public Class clsSecurity
    ''' <summary>
    ''' Collection.Item throws on a missing key, which is why each lookup below sits inside a Try.
    ''' </summary>
    Private m_Users As New Collection
    Private m_CurrentUser As clsUserInfo
    ''' <summary>
    ''' Main record file. While security is off, its contents are moved to the backup path on the
    ''' next line.
    ''' </summary>
    Private m_File As String = "D:\Active\SecurityInfo.dat"
    Private m_BkFile As String = "D:\Active\SecurityInfo.bak"
    Private m_Enabled As Boolean

    Public Sub New()
        Dim NewUser As clsUserInfo
        ' An existing file means security is on. A missing file means either a first run or that
        ' Enabled was set to False, which moved the file to the backup.
        If System.IO.File.Exists(m_File) Then
            ReadSecurityFile(m_File)
            m_CurrentUser = Nothing
            m_Enabled = True
        Else
            ' Admin is keyed ADMIN but named in mixed case. It becomes the current user, which
            ' passes the privilege-0 check in the Enabled setter.
            NewUser = New clsUserInfo("Admin", "ADMIN", 0, False)
            m_Users.Add(NewUser, "ADMIN")
            m_CurrentUser = NewUser
            m_Enabled = False
        End If
        ' Runs on both branches, so Service exists even when the file lacks it. It is keyed
        ' SERVICE to match the upper-cased lookups.
        NewUser = GetUserByName("Service")
        If NewUser Is Nothing Then
            NewUser = New clsUserInfo("Service", "QUAVOVEXService", 0, False)
            m_Users.Add(NewUser, "SERVICE")
        End If
    End Sub

    ''' <summary>
    ''' Reads consecutive 64-byte records until a read comes back short, so a trailing partial
    ''' record is ignored. Any exception, such as a duplicate name making Collection.Add throw, is
    ''' swallowed, and the users loaded so far are kept.
    ''' </summary>
    Private Sub ReadSecurityFile(ByVal FilePath As String)
        Dim NewUser As clsUserInfo
        Dim BytesRead As Int32
        Dim bBuff(63) As Byte
        Dim strmData As System.IO.FileStream = Nothing

        Try
            strmData = System.IO.File.Open(FilePath, IO.FileMode.Open)
            Do
                BytesRead = strmData.Read(bBuff, 0, 64)
                If BytesRead = 64 Then
                    NewUser = New clsUserInfo(bBuff)
                    m_Users.Add(NewUser, UCase(NewUser.UserName))
                End If
            Loop While BytesRead = 64
            strmData.Close()
        Catch ex As Exception
        Finally
            If Not strmData Is Nothing Then strmData.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Recreates the file with one record per user whose DefUser flag is False. Admin and Service
    ''' are created with that flag False, so they are written too.
    ''' </summary>
    Public Sub WriteSecurityFile()
        Dim User As clsUserInfo
        Dim strmData As System.IO.FileStream

        If System.IO.File.Exists(m_File) Then System.IO.File.Delete(m_File)

        strmData = System.IO.File.Create(m_File)

        For Each User In m_Users
            If Not User.DefUser Then
                strmData.Write(User.FillBuff, 0, 64)
            End If
        Next

        strmData.Close()
    End Sub

    Public Sub AddUser(ByVal Name As String, ByVal PW As String, ByVal PL As Integer)
        Dim u As clsUserInfo
        ' The check ignores case, so a user named Service in any case can be neither added nor
        ' changed here.
        If UCase(Name) = "SERVICE" Then Exit Sub

        Try
            u = m_Users.Item(UCase(Name))
        Catch ex As Exception
            u = Nothing
        End Try

        If u Is Nothing Then
            ' New users are stored under the upper-cased name, so that name is also what the file
            ' holds.
            u = New clsUserInfo(UCase(Name), PW, PL, False)
            m_Users.Add(u, UCase(Name))
        Else
            u.Password = PW
            u.PrivilegeLevel = PL
            u.DefUser = False
        End If

        WriteSecurityFile()
    End Sub

    Public Sub RemoveUser(ByVal Name As String)
        Dim u As clsUserInfo
        If UCase(Name) = "SERVICE" Then Exit Sub

        Try
            u = m_Users.Item(UCase(Name))
        Catch ex As Exception
            u = Nothing
        End Try

        If Not (u Is Nothing) Then
            m_Users.Remove(UCase(Name))
            WriteSecurityFile()
        End If
    End Sub

    Public ReadOnly Property CurrentUser() As clsUserInfo
        Get
            CurrentUser = m_CurrentUser
        End Get
    End Property

    Public Function Logon(ByVal User As String, ByVal PW As String) As clsUserInfo
        Dim UserInfo As clsUserInfo

        ' Cleared first, so a failed attempt leaves nobody logged on. An unknown name makes Item
        ' throw, the Catch handles it, and the result is Nothing.
        m_CurrentUser = Nothing
        Try
            UserInfo = CType(m_Users.Item(UCase(User)), clsUserInfo)
            If Not (UserInfo Is Nothing) Then
                If PW = UserInfo.Password Then
                    m_CurrentUser = UserInfo
                End If
            End If
        Catch ex As Exception

        End Try


        Logon = m_CurrentUser
    End Function

    Public Sub LogOff()
        m_CurrentUser = Nothing
    End Sub

    Public Sub ChangePermissionLevel(ByVal User As String, ByVal PL As Integer)
        Dim u As clsUserInfo
        Try
            u = m_Users.Item(UCase(User))
        Catch ex As Exception
            u = Nothing
        End Try

        If Not (u Is Nothing) Then
            u.PrivilegeLevel = PL
            WriteSecurityFile()
        End If
    End Sub

    Public Function GetUserByName(ByVal Name As String) As clsUserInfo
        Dim u As clsUserInfo = Nothing

        Try
            u = m_Users.Item(UCase(Name))
        Catch ex As Exception
            Return Nothing
        End Try

        Return u
    End Function

    Public Property Enabled() As Boolean
        Get
            Enabled = m_Enabled
        End Get
        Set(ByVal Value As Boolean)
            ' Only a logged-on user with PrivilegeLevel 0 can change the setting. Anyone else is
            ' ignored silently, and m_Enabled stays unchanged.
            If m_CurrentUser Is Nothing OrElse m_CurrentUser.PrivilegeLevel <> 0 Then Exit Property

            If Value = True And m_Enabled = False Then
                ' Re-enabling restores the backup over the main file and rebuilds the collection
                ' from it, so users added while security was off are dropped. Service is then
                ' re-added if missing and the file rewritten.
                If System.IO.File.Exists(m_BkFile) Then
                    System.IO.File.Copy(m_BkFile, m_File, True)
                    System.IO.File.Delete(m_BkFile)
                    m_Users = Nothing
                    m_Users = New Collection
                    ReadSecurityFile(m_File)
                    Dim u As clsUserInfo
                    u = GetUserByName("Service")
                    If u Is Nothing Then
                        u = New clsUserInfo("Service", "QUAVOVEXService", 0, False)
                        m_Users.Add(u, "SERVICE")
                    End If
                    WriteSecurityFile()
                Else
                    ' With no backup, the in-memory users, including any seeded Admin, become the
                    ' file's contents.
                    WriteSecurityFile()
                End If
            ElseIf m_Enabled = True And Value = False Then
                If System.IO.File.Exists(m_File) Then
                    ' Copy without the overwrite flag throws if a backup file already exists.
                    System.IO.File.Copy(m_File, m_BkFile)
                    System.IO.File.Delete(m_File)
                End If
            End If
            m_Enabled = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the live collection, so changes a caller makes reach the file only when a method
    ''' here next calls WriteSecurityFile.
    ''' </summary>
    Public ReadOnly Property Users() As Collection
        Get
            Users = m_Users
        End Get
    End Property

End Class
