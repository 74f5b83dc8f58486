''' <summary>
''' One tutor's preferences, as its tutor file (clsTutorFileHandler) holds them: name, class
''' folder, language, last class, default folders, auto-scan and thumbnail settings and program
''' shortcuts.
''' </summary>
Public Class clsTutorPreferencies
    Implements ICloneable

    Public Property Name As String = ""
    Public Property ClassDirectory As String = ""
    Public Property LastClass As String = ""
    Public Property Culture As String = ""
    ''' <summary>Seconds between automatic monitor switches, 5 to 180.</summary>
    Public Property AutoScanInterval As Integer = 10
    ''' <summary>A UserSortMode value, from 1.</summary>
    Public Property AutoScanOrder As Integer = 1
    Public Property RemoteStretchMode As Integer
    Public Property MediaFileFolder As String = ""
    Public Property WebPolicyFileFolder As String = ""
    Public Property DocumentFolder As String = ""
    Public Property VocabFolder As String = ""
    Public Property ExamCollectionFolder As String = ""
    Public Property ExamTestFolder As String = ""
    Public Property AppListFileFolder As String = ""
    Public Property ThumbNailSizeClassroom As Size = BrandPridelio.TutorCommon.Constant.ThumbNailSizeMin
    Public Property ThumbNailSizeThumbView As Size = BrandPridelio.TutorCommon.Constant.ThumbNailSizeMin
    ''' <summary>Program command lines keyed "0", "1", ...</summary>
    Public Property ProgramShortcuts As New SortedList(Of String, String)
    ''' <summary>The tutor file these preferences were read from, with its path.</summary>
    Public Property ConfigFileName As String = ""

    Public ReadOnly Property ConfigFileNameBody As String
        Get
            Return IO.Path.GetFileNameWithoutExtension(ConfigFileName)
        End Get
    End Property

    Public ReadOnly Property ConfigFilePath As String
        Get
            Return IO.Path.GetDirectoryName(ConfigFileName)
        End Get
    End Property

    ''' <summary>The activities a session of this tutor can run: those of the licensed product.</summary>
    Public ReadOnly Property Activities As SortedList
        Get
            Return modMain.ACTIVITIES.ProductItems
        End Get
    End Property

    ''' <summary>A copy with its own shortcut list.</summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim oCopy As clsTutorPreferencies = CType(MemberwiseClone(), clsTutorPreferencies)
        oCopy.ProgramShortcuts = New SortedList(Of String, String)(ProgramShortcuts)
        Return oCopy
    End Function

End Class
