' Saves a classroom, with its sessions and their students, to an XML class file, and reads it back
' through DataSet XML inference. Write emits one Classroom root that holds Session and Student
' elements side by side, and ties each student to its session only through the SessionID
' attribute. Read loads the file into a DataSet, where each element name becomes a table and each
' attribute a column. It merges sessions into the app model first, then adds students only to
' sessions that exist by then. VerifyClassFile, ReadItem and GetStudents read the same file for a
' table check, a single Classroom attribute, or a student list that ignores sessions. Every method
' uses the PN_ constants, so the names Write emits are exactly the table and column names the
' readers look up.
#Region " Imports "
Imports System.Xml
Imports BrandPridelio.TutorCommon
#End Region

''' -----------------------------------------------------------------------------
''' Project	 : Tutor400
''' Class	 : clsClassFileHandler
''' 
''' -----------------------------------------------------------------------------
''' <summary>
'''     Handles the classfile in XML format
''' </summary>
''' <remarks>
''' </remarks>
''' <history>
''' 	[Administrator]	01.03.2011	Created
''' </history>
''' -----------------------------------------------------------------------------
Friend Class clsClassFileHandler

    '' 
    '' Constants
    ''
    Const PN_CLASSROOM As String = "Classroom"
    ''' <summary>
    ''' Element names (Classroom, Session, Student) become DataSet table names after ReadXml, and
    ''' attribute names become column names. Renaming any constant changes both what is written and
    ''' what is looked up, so files written with the old name would no longer be read.
    ''' </summary>
    Const PN_CLASSROOM_NAME As String = "ClassName"
    Const PN_ACTIVE_SESID As String = "ActiveSessionID"
    Const PN_SESSION As String = "Session"
    Const PN_ID As String = "ID"
    Const PN_ACTIVITY_ID As String = "ActivityType"
    Const PN_ACTIVITYTYPE_ID As String = "ActivityTypeID"
    Const PN_POSNO As String = "PosNo"
    Const PN_NAME As String = "Name"
    Const PN_SESID As String = "SessionID"
    Const PN_WSNR As String = "WSNumber"
    Const PN_WSDOMAIN As String = "WSDomain"
    Const PN_LOC_X As String = "X"
    Const PN_LOC_Y As String = "Y"
    Const PN_STUDENT As String = "Student"
    Const PN_MAC_ADDRESS As String = "MACAddress"
    Const PN_CONNTYPE As String = "ConnType"
    Const PN_COMPUTERNAME As String = "ComputerName"
    Const PN_LOGINNAME As String = "LoginName"
    Const PN_VOLUMEGAIN As String = "VolumeGain"

    '' 
    '' Methods
    ''

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Writes the specified appmodel to the specified classfile
    ''' </summary>
    ''' <param name="sFileName">classfile</param>
    ''' <param name="oApp">appmodel</param>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	[Administrator]	16.07.2009	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Shared Sub Write(ByVal sFileName As String, ByVal oApp As clsAppModel)
        ' sFileName - full path et filename of the file to be written
        ' oApp - the appmodel to save

        If sFileName Is Nothing OrElse oApp Is Nothing Then Return

        Dim oWr As System.Xml.XmlTextWriter

        ' The writer creates or overwrites sFileName as UTF-16 text. It is built before the Try,
        ' so the Finally block only ever closes a writer that exists.
        oWr = New System.Xml.XmlTextWriter(sFileName, System.Text.Encoding.Unicode)
        Try
        ' Passing True marks the XML declaration as standalone="yes".
        oWr.WriteStartDocument(True)

        ' Werte wiederholter Elemente werden jeweils eingerückt
        oWr.Formatting = System.Xml.Formatting.Indented

        ' The single Classroom root carries the class name and active session ID as attributes.
        ' Read takes them from the first row of the Classroom table.
        oWr.WriteStartElement(PN_CLASSROOM)
        oWr.WriteAttributeString(PN_CLASSROOM_NAME, oApp.ClassName)
        oWr.WriteAttributeString(PN_ACTIVE_SESID, oApp.ActiveSessionID.ToString)

        Dim oSession As clsSession
        Dim oStudent As clsUser
        For Each oSession In oApp.Sessions.Values
            oWr.WriteStartElement(PN_SESSION)
            oWr.WriteAttributeString(PN_ID, oSession.ID.ToString)
            oWr.WriteAttributeString(PN_ACTIVITY_ID, oSession.ActivityType.ToString)
            ' A session without a custom activity writes ActivityTypeID "0", the same value Read
            ' falls back to when the attribute is missing.
            If oSession.Activity.CustomActivity Is Nothing Then
                oWr.WriteAttributeString(PN_ACTIVITYTYPE_ID, 0.ToString)
            Else
                oWr.WriteAttributeString(PN_ACTIVITYTYPE_ID, oSession.Activity.CustomActivity.Id.ToString)
            End If
            ' The Session element is closed before its students are written, so Student elements
            ' are siblings of Session under Classroom. The SessionID attribute on each student is
            ' the only link Read uses to put the student back into its session.
            oWr.WriteEndElement()

            For Each oStudent In oSession.Users.Values
                oWr.WriteStartElement(PN_STUDENT)
                oWr.WriteAttributeString(PN_ID, oStudent.ID.ToString)
                oWr.WriteAttributeString(PN_POSNO, oStudent.ClassroomPos.ToString)
                oWr.WriteAttributeString(PN_NAME, oStudent.Name.ToString)
                oWr.WriteAttributeString(PN_SESID, oStudent.SessionID.ToString)
                oWr.WriteAttributeString(PN_WSNR, oStudent.WSNumber.ToString)
                oWr.WriteAttributeString(PN_WSDOMAIN, oStudent.WSDomain.ToString)
                oWr.WriteAttributeString(PN_LOC_X, oStudent.Location.X.ToString)
                oWr.WriteAttributeString(PN_LOC_Y, oStudent.Location.Y.ToString)
                oWr.WriteAttributeString(PN_MAC_ADDRESS, oStudent.MACAddress.ToString)
                oWr.WriteAttributeString(PN_COMPUTERNAME, oStudent.ComputerName.ToString)
                oWr.WriteAttributeString(PN_LOGINNAME, oStudent.LoginName.ToString)
                ' CStr on an enum value gives its number, e.g. "1", not the member name, which is
                ' the form the CInt in Read expects.
                oWr.WriteAttributeString(PN_CONNTYPE, CStr(oStudent.ConnectionType))
                oWr.WriteAttributeString(PN_VOLUMEGAIN, System.Xml.XmlConvert.ToString(oStudent.VolumeGain))
                oWr.WriteEndElement()
            Next
        Next
        oWr.WriteEndElement()
        oWr.WriteEndDocument()
        Finally
            ' Closing in Finally releases the file even when reading a session or student property
            ' throws partway through, leaving a truncated file behind.
            oWr.Close()
        End Try
        oWr = Nothing
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Reads the content of the specified classfile to the specified appmodel 
    ''' </summary>
    ''' <param name="sFileName"></param>
    ''' <param name="oApp">appmodel</param>
    ''' <returns>appmodel populated with classfile content</returns>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	[Administrator]	01.03.2011	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Shared Function Read(ByVal sFileName As String, ByRef oApp As clsAppModel) As Boolean

        ' Nothing is read when either argument is Nothing. oApp is only filled in and is never
        ' replaced.
        If sFileName Is Nothing OrElse oApp Is Nothing Then Return False

        Dim oDs As New DataSet
        Dim oDt As New DataTable

        ' This check sits outside the Try, so a missing file reaches the caller as
        ' FileNotFoundException rather than as the XmlException raised by the Catch below.
        If Not System.IO.File.Exists(sFileName) Then
            APPLOG.WriteLine(Logger.MessageLevel.ERROR, "File not found classfile: " & sFileName)
            Throw New System.IO.FileNotFoundException("File not found classfile: " & sFileName)
        End If

        ' Any exception inside this block, such as non-integer text given to XmlConvert.ToInt32 or
        ' a missing required column, becomes one XmlException with a fixed message. The Return
        ' False paths inside are ordinary returns and pass through unchanged.
        Try
            APPLOG.WriteLine()
            APPLOG.WriteLine("Reading class file           " & sFileName)
            oDs.Locale = Globalization.CultureInfo.CurrentCulture
            ' ReadXml infers the structure from the file. This is why the code below tests
            ' Tables.Contains and Columns.Contains instead of walking XML nodes.
            oDs.ReadXml(sFileName)

            ' Only a missing Classroom table returns False. Missing Session or Student tables just
            ' log warnings, and the method still returns True.
            If Not oDs.Tables.Contains(PN_CLASSROOM) Then
                APPLOG.WriteLine(Logger.MessageLevel.WARNING, "No Classroom table found in classfile: " & sFileName)
                Return False
            End If
            ' Only the first Classroom row is read, matching the single root that Write produces.
            oDt = oDs.Tables(PN_CLASSROOM)
            oDt.Locale = Globalization.CultureInfo.CurrentCulture

            If oDt.Columns.Contains(PN_ACTIVE_SESID) Then
                ' The value goes through XmlConvert.ToInt32 and back to text. Non-integer text
                ' fails the whole read, and text such as "007" is stored as "7".
                oApp.ActiveSessionID = XmlConvert.ToInt32(oDt.Rows(0)(PN_ACTIVE_SESID).ToString).ToString
            Else
                oApp.ActiveSessionID = "0"
            End If
            APPLOG.WriteLine(" ActiveSessionID             " & oApp.ActiveSessionID.ToString)

            If oDt.Columns.Contains(PN_CLASSROOM_NAME) Then
                oApp.ClassName = oDt.Rows(0)(PN_CLASSROOM_NAME).ToString
            Else
                oApp.ClassName = ""
            End If
            APPLOG.WriteLine(" ClassName                   " & oApp.ClassName.ToString)

            ' CREATE SESSIONs bases on Sessions table data
            ' Find in classfile the Sessions table....

            If oDs.Tables.Contains(PN_SESSION) Then

                oDt = oDs.Tables(PN_SESSION)

                Dim i As Integer
                Dim iSessionID As Integer
                Dim oSession As clsSession
                Dim oSes As clsSession
                For i = 0 To oDt.Rows.Count - 1
                    ' ID has no column check, so a Session row without it fails the read. A
                    ' session already held under the same key is updated in place rather than
                    ' replaced, so reading merges into existing sessions. A duplicate ID later in
                    ' the file updates the object added by the earlier row.
                    iSessionID = XmlConvert.ToInt32(oDt.Rows(i)(PN_ID).ToString)
                    If Not oApp.Sessions.ContainsKey(iSessionID.ToString) Then
                        oSession = New clsSession
                    Else
                        oSession = oApp.Sessions(iSessionID.ToString)
                    End If

                    oSes = oSession
                    ' The ID is normalized the same way as ActiveSessionID, e.g. "03" becomes "3",
                    ' so it equals the key iSessionID.ToString used for lookup and Add.
                    oSes.ID = XmlConvert.ToInt32(oDt.Rows(i)(PN_ID).ToString).ToString

                    If oDt.Columns.Contains(PN_ACTIVITY_ID) Then
                        oSes.ActivityType = XmlConvert.ToInt32(oDt.Rows(i)(PN_ACTIVITY_ID).ToString)
                    Else
                        oSes.ActivityType = BRAND.DEFAULT_ACTIVITY_TYPE
                    End If

                    If oDt.Columns.Contains(PN_ACTIVITYTYPE_ID) Then
                        ' ActivityTypeID is kept as raw text without parsing, so the "0" written
                        ' for sessions without a custom activity comes back unchanged.
                        oSes.ActivityTypeID = oDt.Rows(i)(PN_ACTIVITYTYPE_ID).ToString
                    Else
                        oSes.ActivityTypeID = "0"
                    End If

                    APPLOG.WriteLine(" Session                     ID: " & oSes.ID.ToString & "  ActivityType: " & oSes.ActivityType.ToString & "  ActivityTypeID: " & oSes.ActivityTypeID.ToString)
                    oSes = Nothing

                    ' Only sessions not found at the start of this row are added, so objects
                    ' already in oApp.Sessions keep their identity.
                    If Not oApp.Sessions.ContainsKey(iSessionID.ToString) Then
                        oApp.Sessions.Add(oSession.ID.ToString, oSession)
                    End If
                    oSession = Nothing
                Next
            Else
                APPLOG.WriteLine(Logger.MessageLevel.WARNING, "No Sessions table found in classfile: " & sFileName)
            End If

            ' Students are read after all sessions because each one is added only to a session
            ' that already exists. This includes sessions that were in oApp before the read.
            If oDs.Tables.Contains(PN_STUDENT) Then
                Dim i As Integer
                Dim iSessionID As Integer
                Dim iStudRestored As Integer

                iStudRestored = 0
                oDt = oDs.Tables(PN_STUDENT)

                ' Create students
                For i = 0 To oDt.Rows.Count - 1
                    ' SessionID is parsed before any column check, so a Student table without that
                    ' attribute fails the read.
                    iSessionID = XmlConvert.ToInt32(oDt.Rows(i)(PN_SESID).ToString)

                    If oApp.Sessions.ContainsKey(iSessionID.ToString) Then
                        If oDt.Columns.Contains(PN_ID) Then
                            Dim oStudent As New clsUser
                            Dim oUsr As clsUser = oStudent
                            ' Point is a structure that starts at (0, 0), so a missing X or Y
                            ' attribute leaves that coordinate at 0.
                            Dim oLocation As Point

                            ' Required attributes for student...
                            oUsr.ID = XmlConvert.ToInt32(oDt.Rows(i)(PN_ID).ToString)

                            If oDt.Columns.Contains(PN_SESID) Then
                                oUsr.SessionID = XmlConvert.ToInt32(oDt.Rows(i)(PN_SESID).ToString).ToString
                            Else
                                oUsr.SessionID = "0"
                            End If

                            If oDt.Columns.Contains(PN_NAME) Then
                                oUsr.Name = oDt.Rows(i)(PN_NAME).ToString
                            Else
                                ' With the fallback text "Unknown", a student with ID 12 and no
                                ' Name becomes "Unknown_12".
                                oUsr.Name = LOCAL.Text("STUD_NAME_UNKNOWN", "Unknown") & "_" & oUsr.ID.ToString
                            End If

                            If oDt.Columns.Contains(PN_POSNO) Then
                                oUsr.ClassroomPos = oDt.Rows(i)(PN_POSNO).ToString
                            End If

                            ' Without WSDomain or WSNumber attributes, both fall back to the
                            ' student ID as text, e.g. "12".
                            If oDt.Columns.Contains(PN_WSDOMAIN) Then
                                oUsr.WSDomain = oDt.Rows(i)(PN_WSDOMAIN).ToString
                            Else
                                oUsr.WSDomain = oUsr.ID.ToString
                            End If

                            If oDt.Columns.Contains(PN_WSNR) Then
                                oUsr.WSNumber = oDt.Rows(i)(PN_WSNR).ToString
                            Else
                                oUsr.WSNumber = oUsr.ID.ToString
                            End If

                            If oDt.Columns.Contains(PN_LOC_X) Then
                                oLocation.X = XmlConvert.ToInt32(oDt.Rows(i)(PN_LOC_X).ToString)
                            End If

                            If oDt.Columns.Contains(PN_LOC_Y) Then
                                oLocation.Y = XmlConvert.ToInt32(oDt.Rows(i)(PN_LOC_Y).ToString)
                            End If

                            oUsr.Location = oLocation

                            If oDt.Columns.Contains(PN_MAC_ADDRESS) Then
                                oUsr.MACAddress = oDt.Rows(i)(PN_MAC_ADDRESS).ToString
                            End If

                            If oDt.Columns.Contains(PN_COMPUTERNAME) Then
                                oUsr.ComputerName = oDt.Rows(i)(PN_COMPUTERNAME).ToString
                            End If

                            If oDt.Columns.Contains(PN_LOGINNAME) Then
                                oUsr.LoginName = oDt.Rows(i)(PN_LOGINNAME).ToString
                            End If

                            If oDt.Columns.Contains(PN_CONNTYPE) Then
                                ' CInt accepts the numeric text that Write produced with CStr.
                                ' Text that is not a number raises an exception, which ends the
                                ' read.
                                oUsr.ConnectionType = CType(CInt(oDt.Rows(i)(PN_CONNTYPE).ToString), StudentConnectionType)
                                ' The bounds are 0 and the count of distinct values - 1 (other names
                                ' of one value count once). This equals the enum's value range only while members
                                ' are numbered 0, 1, 2 ... in order; e.g. with three members, 3 or
                                ' -1 becomes Normal.
                                If oUsr.ConnectionType < System.Enum.GetValues(GetType(StudentConnectionType)).GetLowerBound(0) _
                                        Or oUsr.ConnectionType > System.Enum.GetValues(GetType(StudentConnectionType)).Cast(Of Integer).Distinct.Count - 1 Then
                                    oUsr.ConnectionType = StudentConnectionType.Normal
                                End If
                            End If

                            If oDt.Columns.Contains(PN_VOLUMEGAIN) Then
                                ' Parsed with XmlConvert to match the culture-independent text
                                ' that Write emits.
                                oUsr.VolumeGain = XmlConvert.ToDouble(oDt.Rows(i)(PN_VOLUMEGAIN).ToString)
                            End If


                            APPLOG.WriteLine(" Student                     ID: " & oUsr.ID.ToString & "  Name: " & oUsr.Name.ToString & "  SessionID: " & oUsr.SessionID.ToString & "  X-pos: " & oLocation.X.ToString & "  Y-pos: " & oLocation.Y.ToString & "  WSDomain: " & oUsr.WSDomain & "  MACAddress: " & oUsr.MACAddress & "  LoginName: " & oUsr.LoginName & "  ComputerName: " & oUsr.ComputerName & "  ConnType: " & oUsr.ConnectionType.ToString & "  VolumeGain: " & oUsr.VolumeGain.ToString)

                            oUsr = Nothing

                            ' This lookup cannot miss, since the enclosing test already confirmed
                            ' the key.
                            Dim oSession As clsSession = oApp.Sessions(iSessionID.ToString)

                            ' Students go through the session's Controller.StudentAdd instead of
                            ' being placed directly into the Users collection that Write iterates.
                            oSession.Controller.StudentAdd(oStudent)
                            oStudent = Nothing
                            ' The counter covers only students actually added. Skipped rows are
                            ' logged separately and are not counted.
                            iStudRestored = iStudRestored + 1
                        Else
                            APPLOG.WriteLine("Student ID number is missing -> Student was NOT populated.")
                        End If
                    Else
                        ' A student whose SessionID matches no session is dropped. Its IDs are
                        ' logged so the mismatch can be traced in the file.
                        APPLOG.WriteLine("Session not found for student -> Student was NOT populated.")
                        If oDt.Columns.Contains(PN_ID) Then
                            APPLOG.WriteLine(" StudentID = " & oDt.Rows(i)(PN_ID).ToString)
                        End If
                        APPLOG.WriteLine(" SessionID = " & iSessionID.ToString)
                    End If
                Next

                APPLOG.WriteLine("Students count               " & iStudRestored.ToString)

            Else
                APPLOG.WriteLine(Logger.MessageLevel.WARNING, "No Students table found in classfile: " & sFileName)
            End If

            APPLOG.WriteLine()

        Catch e As Exception
            ' Throw and catch to trace the failing caller
            Throw New XmlException("Classfile read exception occured")
        End Try

        ' True means the Classroom table was present and every row parsed. It does not mean any
        ' sessions or students were found.
        Return True
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Checks the specified classfile contains correct tables
    ''' </summary>
    ''' <param name="sFileName"></param>
    ''' <returns>True if classfile contains required table, otherwise False</returns>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	[Administrator]	23.10.2009	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Shared Function VerifyClassFile(ByVal sFileName As String) As Boolean

        ' There is no file-exists test or Try here, so a missing or malformed file throws from
        ' ReadXml to the caller. Only a readable file that lacks a required table returns False.
        If sFileName Is Nothing Then Return False

        Dim oDs As New DataSet

        APPLOG.WriteLine()
        APPLOG.WriteLine("Verifying class file         " & sFileName)

        oDs.Locale = Globalization.CultureInfo.CurrentCulture
        oDs.ReadXml(sFileName)

        ' Classroom and Session tables are required. Student is not, so a file with sessions but
        ' no students passes.
        If Not oDs.Tables.Contains(PN_CLASSROOM) Then
            APPLOG.WriteLine(" Corrupted class file        No Classroom table")
            Return False
        ElseIf Not oDs.Tables.Contains(PN_SESSION) Then
            APPLOG.WriteLine(" Corrupted class file        No Session table")
            Return False
        End If

        Return True
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Gets the value of the specified item in the classfile
    ''' and returns the value in the sRetval parameter
    ''' </summary>
    ''' <param name="sFileName">classfile</param>
    ''' <param name="sItemID">classfile item tag name</param>
    ''' <param name="sRetval">classfile item value</param>
    ''' <returns>True if successful otherwise False</returns>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	[Administrator]	30.10.2009	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Shared Function ReadItem(ByVal sFileName As String, ByVal sItemID As String, ByRef sRetval As String) As Boolean
        ' Reads one attribute of the Classroom element without building any app model objects.
        Dim oDs As New DataSet
        Dim oDt As New DataTable

        Try
            ' sRetval is cleared first, so every False return leaves it empty.
            sRetval = ""

            APPLOG.WriteLine()
            APPLOG.WriteLine("Reading class file item      " & sFileName)

            oDs.Locale = Globalization.CultureInfo.CurrentCulture
            oDs.ReadXml(sFileName)

            If Not oDs.Tables.Contains(PN_CLASSROOM) Then
                APPLOG.WriteLine(Logger.MessageLevel.WARNING, "No Classroom table found in classfile: " & sFileName)
                Return False
            End If
            oDt = oDs.Tables(PN_CLASSROOM)
            oDt.Locale = Globalization.CultureInfo.CurrentCulture

            ' sItemID is matched against Classroom attribute names, e.g. "ClassName" returns the
            ' class name. The value is returned as unparsed text.
            If oDt.Columns.Contains(sItemID) Then
                sRetval = oDt.Rows(0)(sItemID).ToString
                APPLOG.WriteLine("                             " & sItemID & ": " & sRetval)
                Return True
            Else
                APPLOG.WriteLine("                             " & sItemID & ": " & "Not found")
                Return False
            End If
        Catch e As IO.FileNotFoundException
            ' Only these three exception types are turned into False, each after logging, setting
            ' APPMODEL.OwnExceptionHandling and calling LogException. Any other exception from
            ' ReadXml propagates to the caller.
            APPLOG.WriteLine(Logger.MessageLevel.WARNING, "Reading class configuration file failed. Class file not found. File: " & sFileName)
            APPMODEL.OwnExceptionHandling = True
            LogException(e)
            Return False
        Catch e As XmlException
            APPLOG.WriteLine(Logger.MessageLevel.WARNING, "Reading class configuration file failed. File is corrupted. File: " & sFileName)
            APPMODEL.OwnExceptionHandling = True
            LogException(e)
            Return False
        Catch e As UnauthorizedAccessException
            APPLOG.WriteLine(Logger.MessageLevel.WARNING, "Reading class configuration file failed. File is corrupted. File: " & sFileName)
            APPMODEL.OwnExceptionHandling = True
            LogException(e)
            Return False
        End Try
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Gets users listing in specified class file and returns list of students
    ''' </summary>
    ''' <param name="sFileName">class file name with full path</param>
    ''' <param name="StudentsList">students list in sorted list of clsUser objects</param>
    ''' <returns>True if succesfull, otherwise False</returns>
    ''' <remarks></remarks>
    Public Shared Function GetStudents(ByVal sFileName As String, ByRef StudentsList As SortedList) As Boolean
        ' Builds plain clsUser objects from the Student table into the caller's list. Sessions are
        ' ignored, so students are returned even when their SessionID matches nothing.
        Dim oDs As New DataSet
        Dim oDt As New DataTable

        ' A Nothing or empty file name returns False before any reading or logging.
        If sFileName Is Nothing Then Return False
        If sFileName.Length = 0 Then Return False

        oDs.Locale = Globalization.CultureInfo.CurrentCulture
        Try
            APPLOG.WriteLine()
            APPLOG.WriteLine("Reading class file            " & sFileName)
            oDs.ReadXml(sFileName)

            ' The Classroom table is required here even though only Student data is used.
            If Not oDs.Tables.Contains(PN_CLASSROOM) Then
                APPLOG.WriteLine(Logger.MessageLevel.WARNING, "No Classroom table found in classfile: " & sFileName)
                Return False
            End If
            oDt = oDs.Tables(PN_CLASSROOM)
            oDt.Locale = Globalization.CultureInfo.CurrentCulture

            If oDs.Tables.Contains(PN_STUDENT) Then
                oDt = oDs.Tables(PN_STUDENT)
                Dim iStudCount As Integer

                For iStudCount = 0 To oDt.Rows.Count - 1
                    Dim oStudent As New clsUser
                    Dim oStud As clsUser = oStudent

                    ' Required attributes for student...
                    oStud.ID = XmlConvert.ToInt32(oDt.Rows(iStudCount)(PN_ID).ToString)
                    ' ID, Name, WSDomain and WSNumber are read without column checks, so a file
                    ' lacking one throws an exception that none of the handlers below catch.
                    ' MACAddress, ComputerName and LoginName are optional.
                    oStud.Name = oDt.Rows(iStudCount)(PN_NAME).ToString
                    oStud.WSDomain = oDt.Rows(iStudCount)(PN_WSDOMAIN).ToString
                    oStud.WSNumber = oDt.Rows(iStudCount)(PN_WSNR).ToString

                    If oDt.Columns.Contains(PN_MAC_ADDRESS) Then oStud.MACAddress = oDt.Rows(iStudCount)(PN_MAC_ADDRESS).ToString
                    If oDt.Columns.Contains(PN_COMPUTERNAME) Then oStud.ComputerName = oDt.Rows(iStudCount)(PN_COMPUTERNAME).ToString
                    If oDt.Columns.Contains(PN_LOGINNAME) Then oStud.LoginName = oDt.Rows(iStudCount)(PN_LOGINNAME).ToString

                    APPLOG.WriteLine("  Student:   ID= " & oStud.ID.ToString & "  Name= " & oStud.Name.ToString & "  WSDomain= " & oStud.WSDomain)
                    oStud = Nothing
                    ' StudentsList must already exist and is added to, not cleared. Keys come from
                    ' WS_ID. SortedList.Add throws on a duplicate key, which escapes the handlers
                    ' and leaves the students added so far in the list.
                    StudentsList.Add(oStudent.WS_ID, oStudent)
                    oStudent = Nothing
                Next
            Else
                APPLOG.WriteLine(Logger.MessageLevel.WARNING, "No Students table found in classfile: " & sFileName)
            End If

            APPLOG.WriteLine()
            ' True is returned only here, even when the Student table is missing and nothing was
            ' added.
            Return True
        Catch e As IO.FileNotFoundException
            APPLOG.WriteLine(Logger.MessageLevel.WARNING, "Reading class configuration file failed. Class file not found. File: " & sFileName)
            APPMODEL.OwnExceptionHandling = True
            LogException(e)
        Catch e As XmlException
            APPLOG.WriteLine(Logger.MessageLevel.WARNING, "Reading class configuration file failed. File is corrupted. File: " & sFileName)
            APPMODEL.OwnExceptionHandling = True
            LogException(e)
        Catch e As UnauthorizedAccessException
            APPLOG.WriteLine(Logger.MessageLevel.WARNING, "Reading class configuration file failed. File is corrupted. File: " & sFileName)
            APPMODEL.OwnExceptionHandling = True
            LogException(e)
        End Try

        ' Reached only after one of the three caught exceptions.
        Return False
    End Function

End Class
