' Records whether a sound-set suggestion has already been made, using a small XML marker file in
' the common application-data folder under the brand's branch subfolder. The constructor fixes the
' folder and file paths. Reading SoundSetSuggested only checks that the file exists. Setting it
' either writes a timestamped file through WriteAllValues or deletes the file. File errors are
' logged instead of thrown.
Imports System.IO
Imports System.Xml

Public Class clsRunOnceFileHandler
    Private Const PN_SUGGESTIONS As String = "Suggestions"
    Private Const PN_SOUNDSET As String = "SoundSet"
    Private Const PN_SUGGESTED As String = "SuggestionDate"

    Private m_sFolder As String
    Private m_sRunOnceFileFullname As String
    Private m_sSoundsetVal As String

    Public Sub New()
        m_sFolder = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & CStr(Path.DirectorySeparatorChar) & modMain.BRAND.APPLICATION_BRANCH
        m_sRunOnceFileFullname = m_sFolder & CStr(Path.DirectorySeparatorChar) & "TutorRunOnceInfo.XML"
    End Sub

    Public Property SoundSetSuggested() As Boolean
        Get
            Return File.Exists(m_sRunOnceFileFullname)
        End Get
        Set(ByVal value As Boolean)
            If value Then
                ' The timestamp is written to the file but never read back.
                m_sSoundsetVal = CStr(Now.Date) & " " & Now.ToLongTimeString()
            Else
                m_sSoundsetVal = ""
            End If
            ' Setting True rewrites the whole file; setting False removes it, since only its presence is read.
            If value Then
                WriteAllValues()
            ElseIf File.Exists(m_sRunOnceFileFullname) Then
                Try
                    ' If the delete fails, the error is logged and the setter returns normally, so
                    ' the file stays and the getter still reports True.
                    File.Delete(m_sRunOnceFileFullname)
                Catch ex As UnauthorizedAccessException
                    modMain.APPMODEL.OwnExceptionHandling = True
                    modMain.LogException(ex)
                Catch ex As IOException
                    modMain.APPMODEL.OwnExceptionHandling = True
                    modMain.LogException(ex)
                End Try
            End If
        End Set
    End Property

    Private Sub WriteAllValues()
        Try
            ' Creating the writer overwrites any existing file.
            Dim writer As New XmlTextWriter(m_sRunOnceFileFullname, System.Text.Encoding.Unicode)
            writer.WriteStartDocument(True)
            writer.Formatting = Formatting.Indented
            writer.WriteStartElement(PN_SUGGESTIONS)
            ' The result is a single Suggestions element whose SoundSet attribute holds the
            ' timestamp.
            writer.WriteAttributeString(PN_SOUNDSET, m_sSoundsetVal)
            writer.WriteEndElement()
            writer.WriteEndDocument()
            writer.Close()
        Catch ex As UnauthorizedAccessException
            modMain.APPMODEL.OwnExceptionHandling = True
            modMain.LogException(ex)
        Catch ex As FileNotFoundException
            modMain.APPMODEL.OwnExceptionHandling = True
            modMain.LogException(ex)
        End Try
    End Sub
End Class
