' Keeps a user list in a VB Collection keyed by upper-cased name, saves it as 64-byte records in a
' data file, tracks the logged-on user and switches security on or off. If the data file exists,
' the constructor loads it with security enabled and nobody logged on. Otherwise it creates an
' in-memory Admin who becomes current user, with security disabled. Either way it makes sure a
' Service user exists. AddUser, RemoveUser and ChangePermissionLevel rewrite the whole file after
' each change, and Enabled switches state by moving the data file to or from a backup file.
Option Strict Off
Option Explicit On
Public Class clsSecurity

	''' <summary>
	''' Keys are upper-cased names. Item with a missing key throws, which is why every lookup below
	''' is wrapped in Try.
	''' </summary>
	Private m_Users As New Collection
	Private m_CurrentUser As clsUserInfo
	Private m_File As String
	Private m_BkFile As String
    Private m_Enabled As Boolean

    Public Sub New()
        m_File = "D:\Active\SecurityInfo.dat"
        m_BkFile = "D:\Active\SecurityInfo.bak"
        Dim objTesting As clsUserInfo
        If System.IO.File.Exists(m_File) Then
            ReadSecurityFile(m_File)
            m_CurrentUser = Nothing
            m_Enabled = True
        Else
            ' Key is "ADMIN" while the stored name is "Admin". When this user is later read back
            ' from the file, it is keyed by UCase of the name, which gives the same key.
            objTesting = New clsUserInfo("Admin", "ADMIN", 0, False)
            m_Users.Add(objTesting, "ADMIN")
            m_CurrentUser = objTesting
            m_Enabled = False
        End If
        ' Adds Service when the file had none. Its DefUser is False, so the next WriteSecurityFile
        ' saves it.
        objTesting = GetUserByName("Service")
        If objTesting Is Nothing Then
            objTesting = New clsUserInfo("Service", "SERVICE_PASSWORD_PLACEHOLDER", 0, False)
            m_Users.Add(objTesting, "SERVICE")
        End If
    End Sub

	''' <summary>
	''' Reads 64-byte records until a read returns fewer bytes, so a trailing partial record is
	''' ignored. Any exception, such as a duplicate key from Add, stops reading silently and keeps
	''' the users loaded so far.
	''' </summary>
	Private Sub ReadSecurityFile(ByVal FilePath As String)
		Dim BytesRead As Integer
		Dim bBuff(63) As Byte
		Dim IOFile As System.IO.FileStream = Nothing
		Try
			IOFile = System.IO.File.Open(FilePath, System.IO.FileMode.Open)
			Dim tmpusr As clsUserInfo
			Do
				BytesRead = IOFile.Read(bBuff, 0, 64)
				If BytesRead = 64 Then
					tmpusr = New clsUserInfo(bBuff)
					m_Users.Add(tmpusr, UCase(tmpusr.UserName), Nothing, Nothing)
				End If
			Loop Until BytesRead <> 64
			IOFile.Close()
		Catch exc As Exception
		Finally
			If Not IOFile Is Nothing Then IOFile.Close()
		End Try
	End Sub

	''' <summary>
	''' Deletes and recreates the file, then writes every user whose DefUser is False in collection
	''' order. It runs whatever the value of m_Enabled, and exceptions reach the caller.
	''' </summary>
	Public Sub WriteSecurityFile()

		If System.IO.File.Exists(m_File) Then System.IO.File.Delete(m_File)

		Dim IOFile As System.IO.FileStream = System.IO.File.Create(m_File)
		Dim tmpusr As clsUserInfo
		For Each tmpusr In m_Users
			If tmpusr.DefUser = False Then
				IOFile.Write(tmpusr.FillBuff(), 0, 64)
			End If
		Next
		IOFile.Close()

	End Sub

	''' <summary>
	''' "SERVICE" in any letter case is refused. An existing user gets a new password and level and
	''' has DefUser cleared so it is written out; otherwise a user is added under the upper-cased
	''' name.
	''' </summary>
	Public Sub AddUser(ByVal Name As String, ByVal PW As String, ByVal PL As Integer)

		If UCase(Name) = "SERVICE" Then Exit Sub

		Dim tmpusr As clsUserInfo
		Try
			tmpusr = m_Users.Item(UCase(Name))
		Catch exc As Exception
			tmpusr = Nothing
		End Try

		If tmpusr Is Nothing Then
			tmpusr = New clsUserInfo(UCase(Name), PW, PL, False)
			m_Users.Add(tmpusr, UCase(Name), Nothing, Nothing)
		Else
			tmpusr.Password = PW
			tmpusr.PrivilegeLevel = PL
			tmpusr.DefUser = False
		End If

		Call WriteSecurityFile()

	End Sub

	''' <summary>
	''' Silently ignores "SERVICE" and unknown names. Otherwise it removes the user and rewrites the
	''' file.
	''' </summary>
	Public Sub RemoveUser(ByVal Name As String)

		If UCase(Name) = "SERVICE" Then Exit Sub

		Dim tmpusr As clsUserInfo
		Try
			tmpusr = m_Users.Item(UCase(Name))
		Catch exc As Exception
			tmpusr = Nothing
		End Try

		If tmpusr Is Nothing Then Exit Sub

		m_Users.Remove(UCase(Name))
		Call WriteSecurityFile()

	End Sub

	Public ReadOnly Property CurrentUser() As clsUserInfo
		Get
			CurrentUser = m_CurrentUser
		End Get
	End Property

	''' <summary>
	''' The current user is cleared first, so a failed attempt leaves nobody logged on. The password
	''' must match the stored one exactly, including letter case.
	''' </summary>
	Public Function Logon(ByVal User As String, ByVal PW As String) As clsUserInfo

		m_CurrentUser = Nothing
		Try
			Dim tmpusr As clsUserInfo = m_Users.Item(UCase(User))
			If Not tmpusr Is Nothing Then
				If PW = tmpusr.Password Then
					m_CurrentUser = tmpusr
				End If
			End If
		Catch exc As Exception
		End Try
		Return m_CurrentUser
	End Function

	Public Sub LogOff()

		m_CurrentUser = Nothing

	End Sub

	''' <summary>
	''' Unlike AddUser and RemoveUser, this does not exclude the Service user.
	''' </summary>
	Public Sub ChangePermissionLevel(ByVal User As String, ByVal PL As Integer)

		Dim tmpusr As clsUserInfo
		Try
			tmpusr = m_Users.Item(UCase(User))
		Catch exc As Exception
			tmpusr = Nothing
		End Try

		If Not tmpusr Is Nothing Then
			tmpusr.PrivilegeLevel = PL
			Call WriteSecurityFile()
		End If

	End Sub

	''' <summary>
	''' Returns Nothing for an unknown name, because Exit Function returns the function's default
	''' value.
	''' </summary>
	Public Function GetUserByName(ByVal Name As String) As clsUserInfo
		Dim retval As clsUserInfo = Nothing
		Try
			retval = m_Users.Item(UCase(Name))
		Catch exc As Exception
			Exit Function
		End Try
		Return retval
	End Function

	Public Property Enabled() As Boolean
        Get
            Return m_Enabled
        End Get
        Set(ByVal value As Boolean)
            ' Only a logged-on user with privilege level 0 may change the setting. For anyone else
            ' the request is ignored and m_Enabled stays as it was.
            If m_CurrentUser Is Nothing OrElse m_CurrentUser.PrivilegeLevel <> 0 Then Exit Property
            ' When enabling with a backup present, the backup is restored and the list is reloaded
            ' from it, which discards in-memory users. Service is then re-added if missing and the
            ' file rewritten. Without a backup, the current list is simply written.
            If value = True And m_Enabled = False Then
                If System.IO.File.Exists(m_BkFile) Then
                    System.IO.File.Copy(m_BkFile, m_File, True)
                    System.IO.File.Delete(m_BkFile)
                    m_Users = Nothing
                    m_Users = New Collection
                    ReadSecurityFile(m_File)
                    Dim SvUser As clsUserInfo = GetUserByName("Service")
                    If SvUser Is Nothing Then
                        SvUser = New clsUserInfo("Service", "SERVICE_PASSWORD_PLACEHOLDER", 0, False)
                        m_Users.Add(SvUser, "SERVICE")
                    End If
                    Call WriteSecurityFile()
                Else
                    Call WriteSecurityFile()
                End If
            ElseIf m_Enabled = True And value = False Then
                If System.IO.File.Exists(m_File) Then
                    ' File.Copy without the overwrite flag throws IOException if a backup already
                    ' exists. In that case the data file is kept and m_Enabled does not change.
                    System.IO.File.Copy(m_File, m_BkFile)
                    System.IO.File.Delete(m_File)
                End If
            End If
            ' Assigned last, so if any file step above throws, the flag keeps its old value.
            m_Enabled = value
        End Set
	End Property
	''' <summary>
	''' Returns the live collection. Changes made through it reach the file only on the next
	''' WriteSecurityFile.
	''' </summary>
	Public ReadOnly Property Users() As Collection
		Get
			Users = m_Users
		End Get
	End Property
End Class
