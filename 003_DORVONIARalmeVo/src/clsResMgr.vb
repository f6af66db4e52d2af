''' <summary>
''' Returns interface text for the language last chosen through Language. Each language loads its
''' own file-based resource set.
''' </summary>
Public Class clsResMgr

    Public Enum Lang
        English
        German
        French
        Spanish
        Italian
    End Enum

    Dim rm As Resources.ResourceManager
    Dim meLang As Lang

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' If Language has never been set, rm is Nothing and the call fails. The message box then shows
    ''' and Rs returns Nothing. A name missing from the resources also returns Nothing.
    ''' </summary>
    Public Function Rs(ByVal Name As String) As String
        ' Grab the string from the resource file using name as a ref

        Try
            Rs = rm.GetString(Name)
        Catch ex As Exception
            MsgBox("Error in Get Resource String " & ex.ToString)
        End Try

    End Function

    ''' <summary>
    ''' Italian has no branch of its own, so it falls through to English. Language still reports
    ''' Italian afterwards.
    ''' </summary>
    Public Property Language() As Lang

        Get
            Language = meLang
        End Get

        Set(ByVal Value As Lang)
            ' The chosen value is stored before rm is rebuilt, so Language returns it even if
            ' creating the manager fails.
            meLang = Value
            ' Set rm to nothing to release current resource file
            rm = Nothing
            If Value = Lang.English Then
                ' This will set the object to the resource file for English lang string values
                rm = Resources.ResourceManager.CreateFileBasedResourceManager("C:\DORVONIA\BF310Eng", ".", Nothing)
            ElseIf Value = Lang.French Then
                ' This will set the object to the resource file for French lang string values
                rm = Resources.ResourceManager.CreateFileBasedResourceManager("C:\DORVONIA\BF310Fre", ".", Nothing)

            ElseIf Value = Lang.German Then
                ' This will set the object to the resource file for German lang string values
                rm = Resources.ResourceManager.CreateFileBasedResourceManager("C:\DORVONIA\BF310Ger", ".", Nothing)
            ElseIf Value = Lang.Spanish Then
                ' This will set the object to the resource file for Spanish lang string values
                rm = Resources.ResourceManager.CreateFileBasedResourceManager("C:\DORVONIA\BF310Spa", ".", Nothing)
            Else
                'This will set the object to the resource file for English lang string values
                rm = Resources.ResourceManager.CreateFileBasedResourceManager("C:\DORVONIA\BF310Eng", ".", Nothing)
            End If

        End Set

    End Property

End Class
