Imports System.Globalization

''' <summary>
''' The teacher console's texts (LOCAL). The texts of a culture come from the language file
''' BRAND.DEFAULT_LANGUAGE_FILE.&lt;culture&gt;.txt beside the program, one KEY=Text line each (lines
''' starting with # or ; are comments). A key that the file does not hold gives the caller's
''' default, which is the English text.
''' </summary>
Public Class clsLocalization

    Private Const LANGUAGE_FILE_EXTENSION As String = ".txt"
    Private m_Texts As New Dictionary(Of String, String)
    Private m_sCulture As String = ""

    Public ReadOnly Property CurrentCulture As String
        Get
            Return m_sCulture
        End Get
    End Property

    ''' <summary>Right-to-left reading for the cultures that need it.</summary>
    Public ReadOnly Property MessageBoxOption As MessageBoxOptions
        Get
            Try
                If New CultureInfo(m_sCulture).TextInfo.IsRightToLeft Then Return MessageBoxOptions.RtlReading Or MessageBoxOptions.RightAlign
            Catch ex As ArgumentException
            End Try
            Return CType(0, MessageBoxOptions)
        End Get
    End Property

    ''' <summary>
    ''' Takes the culture from the application settings, or the brand's default, and loads its
    ''' texts. False when no language file is found at all.
    ''' </summary>
    Public Function Initialize() As Boolean
        Dim sCulture As String = APPSETTINGS.Culture
        If sCulture.Length = 0 Then sCulture = BRAND.DEFAULT_CULTURE
        SetCurrentCulture(sCulture)
        Return GetLangResources(False).Count > 0
    End Function

    ''' <summary>
    ''' Loads the texts of sCulture; without its own file the texts of its neutral culture are
    ''' used, and without either the defaults stand.
    ''' </summary>
    Public Sub SetCurrentCulture(ByVal sCulture As String)
        m_sCulture = sCulture
        m_Texts.Clear()
        Dim sFile As String = GetLanguageFile(sCulture)
        If Not IO.File.Exists(sFile) AndAlso sCulture.Contains("-") Then sFile = GetLanguageFile(sCulture.Substring(0, sCulture.IndexOf("-"c)))
        If Not IO.File.Exists(sFile) Then Return
        For Each sLine As String In IO.File.ReadAllLines(sFile)
            Dim iEq As Integer = sLine.IndexOf("="c)
            If iEq > 0 AndAlso Not sLine.StartsWith("#") AndAlso Not sLine.StartsWith(";") Then
                m_Texts(sLine.Substring(0, iEq).Trim) = sLine.Substring(iEq + 1).Replace("\n", vbNewLine)
            End If
        Next
    End Sub

    Public Function Text(ByVal sKey As String, Optional ByVal sDefault As String = "") As String
        Dim sText As String = Nothing
        If sKey IsNot Nothing AndAlso m_Texts.TryGetValue(sKey, sText) AndAlso sText.Length > 0 Then Return sText
        Return sDefault
    End Function

    ''' <summary>
    ''' The selectable languages keyed by culture ID: those with a language file, or with
    ''' bAllLanguages every neutral culture (their missing texts stay English).
    ''' </summary>
    Public Function GetLangResources(ByVal bAllLanguages As Boolean) As SortedList
        Dim oList As New SortedList
        For Each oCulture As CultureInfo In CultureInfo.GetCultures(CultureTypes.AllCultures)
            If oCulture.Name.Length = 0 OrElse oList.ContainsKey(oCulture.Name) Then Continue For
            If bAllLanguages AndAlso oCulture.IsNeutralCulture OrElse IO.File.Exists(GetLanguageFile(oCulture.Name)) Then
                Dim oInfo As New clsCultureInfo
                With oInfo
                    .CultureID = oCulture.Name
                    .SpecificCulture = oCulture.Name
                    Try
                        If oCulture.IsNeutralCulture Then .SpecificCulture = CultureInfo.CreateSpecificCulture(oCulture.Name).Name
                    Catch ex As NotImplementedException
                        ' Mono knows no specific culture for a few neutral ones: the neutral name stands.
                    Catch ex As CultureNotFoundException
                    End Try
                    .LangName = oCulture.NativeName
                    .LangNameInEnglish = oCulture.EnglishName
                    .ListName = oCulture.NativeName & " (" & oCulture.EnglishName & ")"
                End With
                oList.Add(oCulture.Name, oInfo)
            End If
        Next
        Return oList
    End Function

    ''' <summary>
    ''' The help file of the current language, or of the brand's default language when the
    ''' current one has none.
    ''' </summary>
    Public Function GetHelpFileName() As String
        Dim sFile As String = GetHelpFileName(m_sCulture)
        If Not IO.File.Exists(sFile) Then sFile = GetHelpFileName(BRAND.DEFAULT_CULTURE)
        Return sFile
    End Function

    Private Function GetHelpFileName(ByVal sCulture As String) As String
        Return IO.Path.Combine(Application.StartupPath, BRAND.DEFAULT_HELPFILE_PREFIX & "_" & sCulture & "." & BRAND.DEFAULT_HELPFILE_POSTFIX)
    End Function

    Private Function GetLanguageFile(ByVal sCulture As String) As String
        Return IO.Path.Combine(Application.StartupPath, BRAND.DEFAULT_LANGUAGE_FILE & "." & sCulture & LANGUAGE_FILE_EXTENSION)
    End Function

End Class
