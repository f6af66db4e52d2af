''' <summary>
''' Holds one user's name, password, privilege level and DefUser flag, and converts to and from the
''' 64-byte record used by the security file. Bytes 0–31 hold the name, 32–47 the password and 48
''' the level. Each stored byte is the character code plus 128, taken modulo 256, and byte 128 marks
''' padding.
''' </summary>
Public Class clsUserInfo

	Private m_Name As String
	Private m_PW As String
	Private m_PL As Integer
	Private m_Def As Boolean

	Public Sub New(ByVal Name As String, ByVal PW As String, ByVal PL As Integer, ByVal Def As Boolean)
		m_Name = Name
		m_PW = PW
		m_PL = PL
		m_Def = Def
	End Sub

	Public Sub New(ByVal bBuff() As Byte)
		Dim i As Integer = 0
		Dim sName As String = ""
		Dim sPW As String = ""
		' Reads until byte 128 or the end of the field. For example, byte 193 gives (193 + 128)
		' And 255 = 65, which is "A".
		Do While i < 32 And Not (bBuff(i) = 128)
			sName = sName & Chr((bBuff(i) + 128) And 255)
			i = i + 1
		Loop
		m_Name = sName
		i = 32
		Do While i < 48 And Not (bBuff(i) = 128)
			sPW = sPW & Chr((bBuff(i) + 128) And 255)
			i = i + 1
		Loop
		m_PW = sPW
		' Example: a stored 128 gives level 0. Levels from -128 to 127 round-trip through
		' FillBuff; others throw OverflowException there.
		m_PL = bBuff(48) - 128
		' Users loaded from the file are never default users, so WriteSecurityFile writes them
		' back.
		m_Def = False
	End Sub

	Public Function FillBuff() As Byte()
		Dim bBuff(63) As Byte
		Dim i As Integer
		For i = 0 To 63
			bBuff(i) = 128
		Next
		' Names longer than 32 characters and passwords longer than 16 are cut to fit their
		' fields.
		For i = 0 To Math.Min(Len(m_Name), 32) - 1
			bBuff(i) = (Asc(Mid(m_Name, i + 1, 1)) + 128) And 255
		Next
		For i = 0 To Math.Min(Len(m_PW), 16) - 1
			bBuff(i + 32) = (Asc(Mid(m_PW, i + 1, 1)) + 128) And 255
		Next
		bBuff(48) = m_PL + 128
		Return bBuff
	End Function

	Public Property UserName() As String
		Get
			Return m_Name
		End Get
		Set(ByVal Value As String)
			m_Name = Value
		End Set
	End Property

	Public Property Password() As String
		Get
			Return m_PW
		End Get
		Set(ByVal Value As String)
			m_PW = Value
		End Set
	End Property

	Public Property PrivilegeLevel() As Integer
		Get
			Return m_PL
		End Get
		Set(ByVal Value As Integer)
			m_PL = Value
		End Set
	End Property

	Public Property DefUser() As Boolean
		Get
			Return m_Def
		End Get
		Set(ByVal Value As Boolean)
			m_Def = Value
		End Set
	End Property
End Class
