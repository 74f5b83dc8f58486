' Saves and loads the tutor preferences file. Write serializes a clsTutorPreferencies object, plus
' several APPMODEL values, as attributes of one Tutor element that holds a nested ProgramShortcuts
' element. Read loads that same layout back through a DataSet, in which each element becomes a
' table and each attribute becomes a column. The constants in the Data region are shared by both
' directions, so renaming one stops files already on disk from being read. ReadTutorClassDirectory
' and ReadItem reopen the file to fetch single values from the Tutor table without filling a
' preferences object.
Option Strict On
Imports Logger.MessageLevel
Imports System.Xml
Imports System.IO

''' <summary>
''' Handles all issues concering reading en writing data of the settings (clsTutorinfo) to XML using ado.
''' </summary>
Class clsTutorFileHandler

#Region " Data "

    '=== XML ========================================================================================================================================
    Private Const PN_TUTOR As String = "Tutor"
    Private Const PN_NAME As String = "Name"
    Private Const PN_LASTCLASS As String = "LastClass"
    Private Const PN_CLASSDIR As String = "ClassDirectory"
    Private Const PN_CULTURE As String = "Culture"
    Private Const PN_AUTOSCANINTERVAL As String = "AutoscanInterval"
    Private Const PN_AUTOSCANORDER As String = "AutoScanOrder"
    Private Const PN_REMOTESTRETCHMODE As String = "RemoteStretchMode"
    Private Const PN_SESFILES_PATH As String = "SessionFilesPath"
    Private Const PN_COLLECTION_PATH As String = "StudentFilesCollectionPath"
    ''' <summary>
    ''' This is an element name, not an attribute: shortcuts are written into a child element, so
    ''' ReadXml places them in a separate table from the Tutor attributes.
    ''' </summary>
    Private Const PN_PRG_SHORTCUTS As String = "ProgramShortcuts"

    Private Const PN_MEDIAFILE_PATH As String = "MediaFileFolder"
    Private Const PN_WEBPLICY_PATH As String = "WebPolicyFileFolder"
    Private Const PN_DOC_PATH As String = "DocumentFolder"
    Private Const PN_VOCAB_PATH As String = "VocabFolder"
    Private Const PN_EXAM_COLL_PATH As String = "ExamCollectionFolder"
    Private Const PN_EXAM_TEST_PATH As String = "ExamTestFolder"
    Private Const PN_APPSLIST_PATH As String = "ApplistFileFolder"
    Private Const PN_THUMBNAILSIZE_CLASSROOM As String = "ThumbNailSizeClassroom"
    Private Const PN_THUMBNAILSIZE_THUMBWIN As String = "ThumbNailSizeThumbWin"
    Private Const PN_THUMBWIN_LOCATION As String = "ThumbnailWindowLocation"
    Private Const PN_THUMBWIN_SIZE As String = "ThumbnailWindowSize"
    Private Const PN_THUMBWIN_STATE As String = "ThumbnailWindowState"
    Private Const PN_THUMBWIN_MODE As String = "ThumbnailWindowMode"


#End Region

#Region " Public methods "
    ''' <summary>
    ''' Write datafields concerning settings (tutor preferencies) to XML file
    ''' </summary>
    Public Shared Function Write(ByVal sFileName As String, ByVal oTut As clsTutorPreferencies, ByRef oException As System.Exception, ByRef ExcType As BrandPridelio.TutorCommon.FileExceptionType) As Boolean

        ' A null file name or preferences object returns False without assigning ExcType or
        ' oException, so callers cannot rely on those outputs in that case.
        If (sFileName Is Nothing) Then Return False
        If (oTut Is Nothing) Then Return False

        Try
            ' The writer creates or overwrites the file in UTF-16 (Encoding.Unicode); the previous
            ' content is gone as soon as the writer is constructed.
            Using xmlTrw As New System.Xml.XmlTextWriter(sFileName, System.Text.Encoding.Unicode)
            ' Passing True writes standalone="yes" in the XML declaration.
            xmlTrw.WriteStartDocument(True)
            With xmlTrw
                .Formatting = System.Xml.Formatting.Indented
                .WriteStartElement(PN_TUTOR)
                .WriteAttributeString(PN_NAME, oTut.Name)
                .WriteAttributeString(PN_LASTCLASS, oTut.LastClass)
                .WriteAttributeString(PN_CLASSDIR, oTut.ClassDirectory)
                .WriteAttributeString(PN_CULTURE, oTut.Culture)
                ' Numbers are written as plain integer text with CStr, for example 30, and Read
                ' converts them back with CInt, so both sides must keep to whole numbers.
                .WriteAttributeString(PN_AUTOSCANINTERVAL, CStr(oTut.AutoScanInterval))
                .WriteAttributeString(PN_AUTOSCANORDER, CStr(oTut.AutoScanOrder))
                .WriteAttributeString(PN_REMOTESTRETCHMODE, CStr(oTut.RemoteStretchMode))
                ' These two paths come from APPMODEL, not from oTut, and Read assigns them back to
                ' APPMODEL.
                .WriteAttributeString(PN_SESFILES_PATH, APPMODEL.SessionFilesPath)
                .WriteAttributeString(PN_COLLECTION_PATH, APPMODEL.StudentFilesCollectionPath)

                .WriteAttributeString(PN_MEDIAFILE_PATH, oTut.MediaFileFolder)
                .WriteAttributeString(PN_WEBPLICY_PATH, oTut.WebPolicyFileFolder)
                .WriteAttributeString(PN_DOC_PATH, oTut.DocumentFolder)
                .WriteAttributeString(PN_VOCAB_PATH, oTut.VocabFolder)
                .WriteAttributeString(PN_EXAM_COLL_PATH, oTut.ExamCollectionFolder)
                .WriteAttributeString(PN_EXAM_TEST_PATH, oTut.ExamTestFolder)
                .WriteAttributeString(PN_APPSLIST_PATH, oTut.AppListFileFolder)
                ' Sizes and the window location are stored as their ToString text; Read passes
                ' that text to GetSizeFromSpecificString or GetLocationFromSpecificString, so
                ' those parsers must accept this format.
                .WriteAttributeString(PN_THUMBNAILSIZE_CLASSROOM, oTut.ThumbNailSizeClassroom.ToString)
                .WriteAttributeString(PN_THUMBNAILSIZE_THUMBWIN, oTut.ThumbNailSizeThumbView.ToString)
                .WriteAttributeString(PN_THUMBWIN_LOCATION, APPMODEL.ThumbnailWindowLocation.ToString)
                .WriteAttributeString(PN_THUMBWIN_SIZE, APPMODEL.ThumbnailWindowSize.ToString)
                ' Window state and view mode are stored as integers; Read keeps only state Normal
                ' or Maximized and mode 0 or 1.
                .WriteAttributeString(PN_THUMBWIN_STATE, CStr(APPMODEL.ThumbnailWindowState))
                .WriteAttributeString(PN_THUMBWIN_MODE, CStr(APPMODEL.ThumbnailWindowViewMode))

                .WriteStartElement(PN_PRG_SHORTCUTS)
                Dim i As Integer
                ' Keys are looked up as the strings "0" to Count-1, so a key outside that range is
                ' skipped. Example: keys "0" and "2" give Count 2, the loop checks "0" and "1",
                ' and only SC0 is written.
                For i = 0 To oTut.ProgramShortcuts.Count - 1
                    If (oTut.ProgramShortcuts.ContainsKey(i.ToString())) Then
                        ' The SC prefix plus the key forms the attribute name, but Read ignores
                        ' these names and assigns keys by column position.
                        .WriteAttributeString("SC" & i.ToString, CStr(oTut.ProgramShortcuts.Item(i.ToString())))
                    End If
                Next
                .WriteEndElement()

                ' Closes Tutor and then ends the document; Close flushes the text to the file
                ' before the Using block disposes the writer.
                .WriteEndElement()
                .WriteEndDocument()
                .Close()
            End With
            End Using
            ' The success path clears both outputs, so the final check on oException reports
            ' success.
            ExcType = BrandPridelio.TutorCommon.FileExceptionType.None
            oException = Nothing
        Catch exc As UnauthorizedAccessException
            ExcType = BrandPridelio.TutorCommon.FileExceptionType.UnAuthorizedAccess
            oException = exc
            APPMODEL.OwnExceptionHandling = True
        Catch exc As FileNotFoundException
            ExcType = BrandPridelio.TutorCommon.FileExceptionType.NotFound
            oException = exc
            APPMODEL.OwnExceptionHandling = True
        End Try

        ' Every path that reaches here has assigned oException, so it alone decides both the error
        ' logging and the return value.
        If (oException IsNot Nothing) Then
            APPLOG.WriteLine(Error_, "Writing tutor configuration file failed: " & sFileName)
            LogException(oException)
        End If

        Return oException Is Nothing

    End Function
    ''' <summary>
    ''' Vul de clsTutorPreferences met data die daarin bewaard moet worden
    ''' </summary>
    ''' <param name="sFileName">The filename of the ConfigurationFile containing the information about this tutor</param>
    ''' <param name="oTut">Clstutor object containing the data from the config file</param>
    Public Shared Function Read(ByVal sFileName As String, ByRef oTut As clsTutorPreferencies, ByRef retException As BrandPridelio.TutorCommon.FileExceptionType) As Boolean

        ' As in Write, a null argument returns False without assigning retException.
        If (sFileName Is Nothing) Then Return False
        If (oTut Is Nothing) Then Return False

        ' ReadXml infers the schema from the file: the Tutor element becomes a table named Tutor
        ' holding one row, and each of its attributes becomes a column, which is why every value
        ' below is taken from Rows(0).
        Dim XMLdts As New DataSet
        Dim XMLdtt As New DataTable
        APPLOG.WriteLine()
        APPLOG.WriteLine("Reading tutor file           " & sFileName)
        Try

            ' The DataSet's locale and the table's locale are both set to the current culture
            ' before data is read.
            XMLdts.Locale = System.Globalization.CultureInfo.CurrentCulture
            XMLdts.ReadXml(sFileName)
            If (XMLdts.Tables.Contains(PN_TUTOR)) Then
                XMLdtt = XMLdts.Tables(PN_TUTOR)
                XMLdtt.Locale = System.Globalization.CultureInfo.CurrentCulture

                ' Name and ClassDirectory are read without a Columns.Contains check, unlike the
                ' fields that follow, so the file is expected to carry both attributes.
                oTut.Name = XMLdtt.Rows(0).Item(PN_NAME).ToString
                oTut.ClassDirectory = XMLdtt.Rows(0).Item(PN_CLASSDIR).ToString
                ' For these optional fields, a missing attribute keeps the value already on oTut.
                If XMLdtt.Columns.Contains(PN_LASTCLASS) Then oTut.LastClass = XMLdtt.Rows(0).Item(PN_LASTCLASS).ToString
                If XMLdtt.Columns.Contains(PN_CULTURE) Then oTut.Culture = XMLdtt.Rows(0).Item(PN_CULTURE).ToString
                ' CInt converts the attribute text. Text that is not a whole number throws, and the
                ' file is reported as corrupted.
                If XMLdtt.Columns.Contains(PN_AUTOSCANINTERVAL) Then oTut.AutoScanInterval = CInt(XMLdtt.Rows(0).Item(PN_AUTOSCANINTERVAL))
                If XMLdtt.Columns.Contains(PN_AUTOSCANORDER) Then oTut.AutoScanOrder = CInt(XMLdtt.Rows(0).Item(PN_AUTOSCANORDER))
                If XMLdtt.Columns.Contains(PN_REMOTESTRETCHMODE) Then oTut.RemoteStretchMode = CInt(XMLdtt.Rows(0).Item(PN_REMOTESTRETCHMODE))

                ' The path fields differ from the optional fields above: a missing attribute
                ' resets the value to an empty string instead of keeping the earlier one.
                If (XMLdtt.Columns.Contains(PN_SESFILES_PATH)) Then
                    APPMODEL.SessionFilesPath = XMLdtt.Rows(0).Item(PN_SESFILES_PATH).ToString
                Else
                    APPMODEL.SessionFilesPath = ""
                End If

                If (XMLdtt.Columns.Contains(PN_COLLECTION_PATH)) Then
                    APPMODEL.StudentFilesCollectionPath = XMLdtt.Rows(0).Item(PN_COLLECTION_PATH).ToString
                Else
                    APPMODEL.StudentFilesCollectionPath = ""
                End If

                If (XMLdtt.Columns.Contains(PN_MEDIAFILE_PATH)) Then
                    oTut.MediaFileFolder = XMLdtt.Rows(0).Item(PN_MEDIAFILE_PATH).ToString
                Else
                    oTut.MediaFileFolder = ""
                End If
                If (XMLdtt.Columns.Contains(PN_WEBPLICY_PATH)) Then
                    oTut.WebPolicyFileFolder = XMLdtt.Rows(0).Item(PN_WEBPLICY_PATH).ToString
                Else
                    oTut.WebPolicyFileFolder = ""
                End If
                If (XMLdtt.Columns.Contains(PN_DOC_PATH)) Then
                    oTut.DocumentFolder = XMLdtt.Rows(0).Item(PN_DOC_PATH).ToString
                Else
                    oTut.DocumentFolder = ""
                End If
                If (XMLdtt.Columns.Contains(PN_VOCAB_PATH)) Then
                    oTut.VocabFolder = XMLdtt.Rows(0).Item(PN_VOCAB_PATH).ToString
                Else
                    oTut.VocabFolder = ""
                End If
                If (XMLdtt.Columns.Contains(PN_EXAM_COLL_PATH)) Then
                    oTut.ExamCollectionFolder = XMLdtt.Rows(0).Item(PN_EXAM_COLL_PATH).ToString
                Else
                    oTut.ExamCollectionFolder = ""
                End If
                If (XMLdtt.Columns.Contains(PN_EXAM_TEST_PATH)) Then
                    oTut.ExamTestFolder = XMLdtt.Rows(0).Item(PN_EXAM_TEST_PATH).ToString
                Else
                    oTut.ExamTestFolder = ""
                End If
                If (XMLdtt.Columns.Contains(PN_APPSLIST_PATH)) Then
                    oTut.AppListFileFolder = XMLdtt.Rows(0).Item(PN_APPSLIST_PATH).ToString
                Else
                    oTut.AppListFileFolder = ""
                End If

                ' Thumbnail sizes and window geometry keep their earlier values both when the
                ' attribute is missing and when the parser returns False.
                If (XMLdtt.Columns.Contains(PN_THUMBNAILSIZE_CLASSROOM)) Then
                    Dim txtSize As String = XMLdtt.Rows(0).Item(PN_THUMBNAILSIZE_CLASSROOM).ToString
                    Dim szSize As Size
                    If (APPMODEL.Controller.GetSizeFromSpecificString(txtSize, szSize) = True) Then
                        oTut.ThumbNailSizeClassroom = szSize
                    End If
                End If

                If (XMLdtt.Columns.Contains(PN_THUMBNAILSIZE_THUMBWIN)) Then
                    Dim txtSize As String = XMLdtt.Rows(0).Item(PN_THUMBNAILSIZE_THUMBWIN).ToString
                    Dim szSize As Size
                    If (APPMODEL.Controller.GetSizeFromSpecificString(txtSize, szSize) = True) Then
                        oTut.ThumbNailSizeThumbView = szSize
                    End If
                End If

                If (XMLdtt.Columns.Contains(PN_THUMBWIN_LOCATION)) Then
                    Dim txtPoint As String = XMLdtt.Rows(0).Item(PN_THUMBWIN_LOCATION).ToString
                    Dim p As Point
                    If (APPMODEL.Controller.GetLocationFromSpecificString(txtPoint, p) = True) Then
                        APPMODEL.ThumbnailWindowLocation = p
                    End If
                End If
                If (XMLdtt.Columns.Contains(PN_THUMBWIN_SIZE)) Then
                    Dim txtSize As String = XMLdtt.Rows(0).Item(PN_THUMBWIN_SIZE).ToString
                    Dim size As Size
                    If (APPMODEL.Controller.GetSizeFromSpecificString(txtSize, size) = True) Then
                        APPMODEL.ThumbnailWindowSize = size
                    End If
                End If
                If (XMLdtt.Columns.Contains(PN_THUMBWIN_STATE)) Then
                    Dim txtState As String = XMLdtt.Rows(0).Item(PN_THUMBWIN_STATE).ToString
                    ' Val reads the leading number and yields 0 for text without one, so "2" gives
                    ' 2 (Maximized) and unreadable text gives 0 (Normal). The state is applied
                    ' only if it is Normal (0) or Maximized (2); Minimized (1) is ignored and the
                    ' current state stays.
                    Dim lState As Integer = CInt(Val(txtState))
                    If lState = Windows.Forms.FormWindowState.Normal Or lState = Windows.Forms.FormWindowState.Maximized Then
                        APPMODEL.ThumbnailWindowState = CType(lState, FormWindowState)
                    End If
                End If
                If (XMLdtt.Columns.Contains(PN_THUMBWIN_MODE)) Then
                    Dim txtMode As String = XMLdtt.Rows(0).Item(PN_THUMBWIN_MODE).ToString
                    Dim nMode As Integer = CInt(Val(txtMode))
                    ' The mode is applied only when it is 0 or 1; text such as "3" gives 3, which
                    ' is ignored, so the current mode stays.
                    If nMode >= 0 And nMode <= 1 Then
                        APPMODEL.ThumbnailWindowViewMode = nMode
                    End If
                End If
                ' XMLdtt is reused for the shortcut table, since the Tutor table is not needed
                ' past this point.
                If (XMLdts.Tables.Contains(PN_PRG_SHORTCUTS)) Then
                    XMLdtt = XMLdts.Tables(PN_PRG_SHORTCUTS)
                    Dim i As Integer
                    Dim sShortcut As String
                    ' The loop stops one column before the end and leaves out the last column.
                    ' ReadXml's inference adds a relation column to a nested table, so the column
                    ' count includes one column that is not a shortcut. Example: a file with SC0
                    ' and SC1 gives three columns, and i runs 0 to 1.
                    For i = 0 To XMLdtt.Columns.Count - 2
                        sShortcut = XMLdtt.Rows(0).Item(i).ToString
                        ' Shortcuts already in oTut keep their values over the file's values, and
                        ' Add is reached only for new keys, so reading twice adds no duplicates.
                        If (oTut.ProgramShortcuts.ContainsKey(i.ToString()) = False) Then
                            oTut.ProgramShortcuts.Add(i.ToString(), sShortcut)
                        End If
                    Next
                End If
            Else
                'Not tutorinfo found
                APPLOG.WriteLine(Error_, "Reading Tutor configuration file failed: " & sFileName & "  Tutor info not found")
                ' A well-formed file without a Tutor element is reported as Corrupted, the same
                ' result as a parse error.
                retException = BrandPridelio.TutorCommon.FileExceptionType.Corrupted
                Return False
            End If

            ' ConfigFileName is assigned only after every field has been read, so a failed read
            ' leaves the earlier name in place.
            oTut.ConfigFileName = sFileName
            APPLOG.WriteLine("  Name:                      " & oTut.Name)
            APPLOG.WriteLine("  TutorClassDirectory:       " & oTut.ClassDirectory)
            APPLOG.WriteLine("  Culture:                   " & oTut.Culture)
            APPLOG.WriteLine("  LastClass:                 " & oTut.LastClass)
            APPLOG.WriteLine("  AutoScanInterval:          " & oTut.AutoScanInterval.ToString)
            APPLOG.WriteLine("  ThumbNailSizeClassroom:    " & oTut.ThumbNailSizeClassroom.ToString)
            APPLOG.WriteLine("  ThumbNailSizeThumbWin:     " & oTut.ThumbNailSizeThumbView.ToString)
            APPLOG.WriteLine("  ThumbnailWindowLocation:   " & APPMODEL.ThumbnailWindowLocation.ToString)
            APPLOG.WriteLine("  ThumbnailWindowSize:       " & APPMODEL.ThumbnailWindowSize.ToString)
            APPLOG.WriteLine("  ThumbnailWindowState:      " & APPMODEL.ThumbnailWindowState.ToString)
            APPLOG.WriteLine()

            Return True

        Catch sysEx As System.IO.FileNotFoundException
            APPLOG.WriteLine(Error_, "Reading Tutor configuration file failed. Class file not found. File: " & sFileName)
            APPMODEL.OwnExceptionHandling = True
            LogException(sysEx)
            retException = BrandPridelio.TutorCommon.FileExceptionType.NotFound
            Return False
        Catch exXML As XmlException
            APPLOG.WriteLine(Error_, "Reading Tutor configuration file failed: " & sFileName)
            APPMODEL.OwnExceptionHandling = True
            LogException(exXML)
            retException = BrandPridelio.TutorCommon.FileExceptionType.Corrupted
            Return False
        Catch ex As System.UnauthorizedAccessException
            APPLOG.WriteLine(Error_, "Reading Tutor configuration file failed: " & sFileName)
            APPMODEL.OwnExceptionHandling = True
            LogException(ex)
            retException = BrandPridelio.TutorCommon.FileExceptionType.UnAuthorizedAccess
            Return False
        Catch exCast As InvalidCastException
            APPLOG.WriteLine(Error_, "Reading Tutor configuration file failed: " & sFileName)
            APPMODEL.OwnExceptionHandling = True
            LogException(exCast)
            retException = BrandPridelio.TutorCommon.FileExceptionType.Corrupted
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Reads the class directory of the tutor from the tutor configuration file
    ''' </summary>
    ''' <param name="sFileName">The filename of the ConfigurationFile containing the information about this tutor</param>
    Public Shared Function ReadTutorClassDirectory(ByVal sFileName As String, ByRef sTutorClassDirectory As String, ByRef sExceptiontext As String) As Boolean

        ' The whole file is parsed again only to get ClassDirectory; unlike Read, sFileName is not
        ' checked for Nothing, and only not-found and XML errors are caught.
        Dim XMLdts As New DataSet
        Dim XMLdtt As New DataTable

        Try

            XMLdts.Locale = System.Globalization.CultureInfo.CurrentCulture
            XMLdts.ReadXml(sFileName)
            If (XMLdts.Tables.Contains(PN_TUTOR)) Then
                XMLdtt = XMLdts.Tables(PN_TUTOR)
                XMLdtt.Locale = System.Globalization.CultureInfo.CurrentCulture
                ' sTutorClassDirectory is assigned only on this path, so on any failure it keeps
                ' the caller's value.
                sTutorClassDirectory = XMLdtt.Rows(0).Item(PN_CLASSDIR).ToString

                Return True
            End If

            ' Reached when the XML parses but has no Tutor table; the log gets a fixed English
            ' message, while sExceptiontext receives text from LOCAL.Text for the caller to show.
            APPLOG.WriteLine(Error_, "Reading tutor configuration file failed         File: " & sFileName & "  File is corrupted")
            sExceptiontext = LOCAL.Text("CTF_EXC_FILE_CORRUPTED", "File is corrupted")
            Return False

        Catch exFile As System.IO.FileNotFoundException
            APPLOG.WriteLine(Error_, "Reading tutor configuration file failed   File: " & sFileName & "  File not found")
            APPMODEL.OwnExceptionHandling = True
            LogException(exFile)
            sExceptiontext = LOCAL.Text("CTF_EXC_FILE_NOTFOUND", "File not found")
            Return False
        Catch exXml As XmlException
            APPLOG.WriteLine(Error_, "Reading tutor configuration file failed       File:    " & sFileName & "  Exception in reading")
            APPMODEL.OwnExceptionHandling = True
            LogException(exXml)
            sExceptiontext = LOCAL.Text("CTF_EXC_FILE_CORRUPTED", "File is corrupted")
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Leest een field uit de tutorfile, de waarde wordt teruggegeven in sReturnVal
    ''' </summary>
    ''' <param name="sFileName">Pad van tutorfile</param>
    ''' <param name="sItemID">Fieldnaam in tutorfile</param>
    ''' <param name="sRetval">Returnwaarde in sReturnVal</param>
    ''' <returns>Success</returns>
    Public Shared Function ReadItem(ByVal sFileName As String, ByVal sItemID As String, ByRef sRetval As String) As Boolean

        Dim XMLdts As New DataSet
        Dim XMLdtt As New DataTable
        Try
            ' sRetval is cleared first, so every False result leaves it empty.
            sRetval = ""
            APPLOG.WriteLine()
            APPLOG.WriteLine("Reading tutor file item      " & sFileName)
            XMLdts.Locale = System.Globalization.CultureInfo.CurrentCulture
            XMLdts.ReadXml(sFileName)
            If (XMLdts.Tables.Contains(PN_TUTOR) = False) Then
                APPLOG.WriteLine(Error_, "No tutor table found in tutor file: " & sFileName)
                Return False
            End If

            XMLdtt = XMLdts.Tables(PN_TUTOR)
            XMLdtt.Locale = System.Globalization.CultureInfo.CurrentCulture
            ' Only columns of the Tutor table are searched, so sItemID must be one of the Tutor
            ' attribute names; the shortcut attributes are in another table and are never found
            ' here.
            If (XMLdtt.Columns.Contains(sItemID) = True) Then
                sRetval = XMLdtt.Rows(0).Item(sItemID).ToString
                APPLOG.WriteLine("                             " & sItemID & ": " & sRetval)
                Return True
            Else
                APPLOG.WriteLine("                             " & sItemID & ": Not found")
                Return False
            End If
        Catch sysEx As System.IO.FileNotFoundException
            APPLOG.WriteLine("                             " & sItemID & ": Exception in reading")
            APPMODEL.OwnExceptionHandling = True
            LogException(sysEx)
        Catch exXML As XmlException
            APPLOG.WriteLine("                             " & sItemID & ": Exception in reading")
            APPMODEL.OwnExceptionHandling = True
            LogException(exXML)
            Return False
        End Try
    End Function
#End Region

End Class
