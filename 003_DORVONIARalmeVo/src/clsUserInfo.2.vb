''' <summary>
''' Holds one account's name, password, privilege level and DefUser flag, and converts it to and
''' from a 64-byte record. The name occupies bytes 0 to 31 and the password bytes 32 to 47. Each
''' character is stored as its code plus &amp;H80, kept to the low 8 bits, and &amp;H80 marks unused
''' bytes. Byte 48 holds the level plus &amp;H80.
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

    ''' <summary>
    ''' Decodes each field until a &amp;H80 byte or the field end. For example, a stored 193 gives
    ''' (193 + 128) And 255 = 65, the letter A. A character with code 0 encodes as &amp;H80 and so
    ''' ends its field early, and loaded users always get DefUser False.
    ''' </summary>
    Public Sub New(ByVal bBuff() As Byte)
        Dim i As Integer = 0
        Dim dummy As String = ""
        Dim tempname As String = ""

        While (i < 32) And (Not bBuff(i) = &H80)
            dummy = dummy & Chr((bBuff(i) + &H80) And 255)
            i = i + 1
        End While

        m_Name = dummy
        i = 32

        While (i < 48) And (Not bBuff(i) = &H80)
            tempname = tempname & Chr((bBuff(i) + &H80) And 255)
            i = i + 1
        End While

        m_PW = tempname
        ' Maps stored bytes 0 to 255 to levels -128 to 127.
        m_PL = bBuff(48) - &H80

        m_Def = False
    End Sub

    Public Function FillBuff() As Byte()
        Dim bBuff(63) As Byte
        Dim i As Integer

        For i = 0 To 63
            bBuff(i) = &H80
        Next

        ' Names longer than 32 characters and passwords longer than 16 are truncated.
        For i = 0 To Math.Min(Len(m_Name), 32) - 1
            bBuff(i) = (Asc(Mid(m_Name, i + 1, 1)) + &H80) And 255
        Next

        For i = 0 To Math.Min(Len(m_PW), 16) - 1
            bBuff(i + 32) = (Asc(Mid(m_PW, i + 1, 1)) + &H80) And 255
        Next

        ' m_PL must be between -128 and 127, or the conversion to Byte overflows. For example,
        ' level 0 is stored as 128.
        bBuff(48) = m_PL + &H80

        Return bBuff
    End Function

    Public Property UserName() As String
        Get
            UserName = m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property

    Public Property Password() As String
        Get
            Password = m_PW
        End Get
        Set(ByVal Value As String)
            m_PW = Value
        End Set
    End Property

    Public Property PrivilegeLevel() As Integer
        Get
            PrivilegeLevel = m_PL
        End Get
        Set(ByVal Value As Integer)
            m_PL = Value
        End Set
    End Property

    Public Property DefUser() As Boolean
        Get
            DefUser = m_Def
        End Get
        Set(ByVal Value As Boolean)
            m_Def = Value
        End Set
    End Property
End Class
