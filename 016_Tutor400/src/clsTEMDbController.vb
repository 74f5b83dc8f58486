' Copies a TEM4 or TEM8 template Access database from the application's startup folder into a
' result folder as Oraltest.mdb, then appends rows to its T_score and T_universityinfo tables.
' Initialize must run first and return True, because it sets the activity type and the copied
' database's full path, and both insert methods depend on them. Each insert opens its own
' connection, loads the table, adds one row, has a command builder generate the INSERT, and closes
' the connection. Failures are logged and reported as False rather than thrown.
Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Data.OleDb
Imports System.Windows.Forms

''' <summary>
''' used by TEM4/TEM8 test to write test result into database
''' </summary>
''' <remarks></remarks>
Public Class clsTEMDbController
    ''' <summary>
    ''' Set by Initialize. It decides whether a student row also gets role and partner columns.
    ''' </summary>
    Private m_type As GUICommon.TEMActivity.ActivityType
    Private Const m_sTEM4TemplateDb As String = "TEM4DB.TMP"
    Private Const m_sTEM8TemplateDb As String = "TEM8DB.TMP"

    Private m_sTemplateDb As String = ""
    Private m_sDbName As String = "Oraltest.mdb"
    ''' <summary>
    ''' Stays empty until a copy succeeds, so the insert methods cannot reach a database before
    ''' then.
    ''' </summary>
    Private m_sDbFullName As String = ""

    Public Function Initialize(ByVal type As GUICommon.TEMActivity.ActivityType, ByVal resultfolder As String) As Boolean
        Dim bSuccess As Boolean
        m_type = type
        ' Any other activity type copies nothing and leaves bSuccess at its default False.
        Select Case type
            Case GUICommon.TEMActivity.ActivityType.TemfourActivity
                m_sTemplateDb = m_sTEM4TemplateDb
                bSuccess = CopyTemplateDbToResultFolder(resultfolder)
            Case GUICommon.TEMActivity.ActivityType.TemeightActivity
                m_sTemplateDb = m_sTEM8TemplateDb
                bSuccess = CopyTemplateDbToResultFolder(resultfolder)
        End Select
        Return bSuccess
    End Function

    Private Function CopyTemplateDbToResultFolder(ByVal folder As String) As Boolean
        Dim diResultFolder As DirectoryInfo = New DirectoryInfo(folder)

        If (diResultFolder.Exists = False) Then
            Return False
        End If

        ' The template is looked up next to the executable, for example TEM4DB.TMP for TEM4.
        Dim fiTemplateDb As FileInfo = New FileInfo(Application.StartupPath & System.IO.Path.DirectorySeparatorChar & m_sTemplateDb)
        If (fiTemplateDb.Exists = False) Then
            Return False
        End If

        Try
            m_sDbFullName = diResultFolder.FullName & System.IO.Path.DirectorySeparatorChar & m_sDbName
            ' Overwrite is True, so an existing Oraltest.mdb in the result folder is replaced and
            ' each Initialize starts from a fresh template. Only IOException is caught here. Other
            ' exceptions from CopyTo reach the caller.
            fiTemplateDb.CopyTo(m_sDbFullName, True)
        Catch ex As System.IO.IOException
            APPMODEL.OwnExceptionHandling = True
            LogException(ex)

            Return False
        End Try

        Return True
    End Function

    Public Function AddStudentRecord(ByVal oStud As clsUser) As Boolean
        Dim sScoreStudentno As String = oStud.GetSTMProperty("Activities/TEM/Gender")
        Dim sScoreGender As String = oStud.GetSTMProperty("Activities/TEM/Attendance")
        Dim sScoreUniversity As String = oStud.GetSTMProperty("Activities/TEM/Institute")
        ' File names are "RECORD" plus the test id, so TestID 7 gives RECORD7. The partner name is
        ' built the same way from PairTestID.
        Dim sScoreFilename As String = "RECORD" & oStud.TestID.ToString
        Dim sPartnerFilename As String = "RECORD" & oStud.PairTestID.ToString
        Dim sNote As String = ""
        ' The values are passed by position to the private overload below, whose parameter order
        ' differs from the variable names used here.
        Return AddStudentRecord(oStud.TestID.ToString, oStud.Name, sScoreStudentno, oStud.ClassroomPos, sScoreFilename, sNote, sPartnerFilename, sScoreGender, sScoreUniversity)
    End Function

    Private Function AddStudentRecord(ByVal Score_Studentno As String, ByVal Score_name As String, _
                    ByVal Score_gender As String, ByVal Score_Role As String, ByVal Score_filename As String, _
                    ByVal Score_note As String, ByVal Partner_filename As String, ByVal Attendance As String, ByVal Score_University As String) As Boolean
        Dim oCon As OleDbConnection = Nothing
        Dim oDataAdp As OleDbDataAdapter
        Dim oDataSet As DataSet = New DataSet()
        Try
            oCon = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & m_sDbFullName & ";")
            oCon.Open()
            oDataAdp = New OleDbDataAdapter("SELECT * FROM T_score", oCon)
            ' The whole table is loaded only to supply the schema that NewRow needs. No existing
            ' row is changed.
            oDataAdp.Fill(oDataSet, "T_score")
            ' The builder derives an INSERT command from the SELECT. Without it, Update cannot
            ' save the added row.
            Dim oComBuilder As OleDbCommandBuilder = New OleDbCommandBuilder(oDataAdp)

            'Add a new record
            Dim oNewRow As DataRow = oDataSet.Tables(0).NewRow
            oNewRow.Item("Score_Studentno") = Score_Studentno
            oNewRow.Item("Score_name") = Score_name
            oNewRow.Item("Score_gender") = Score_gender
            oNewRow.Item("Score_filename") = Score_filename
            oNewRow.Item("Score_note") = Score_note
            oNewRow.Item("Attendance") = Attendance
            oNewRow.Item("Score_University") = Score_University
            ' TEM8 rows leave Score_Role and Partner_filename unset, so those columns are written
            ' as DBNull.
            If m_type.Equals(GUICommon.TEMActivity.ActivityType.TemfourActivity) Then
                oNewRow.Item("Score_Role") = Score_Role
                oNewRow.Item("Partner_filename") = Partner_filename
            End If

            oDataSet.Tables(0).Rows.Add(oNewRow)
            ' With this set, the added row returns to Unchanged after the insert succeeds.
            oDataAdp.AcceptChangesDuringUpdate = True

            'Updating
            oDataAdp.Update(oDataSet, "T_score")

            Return True
        Catch ex As Exception
            APPMODEL.OwnExceptionHandling = True
            LogException(ex)
            Return False
        Finally
            ' The connection can still be Nothing if the constructor threw, so it is closed only
            ' when it exists, on both the success and failure paths.
            If oCon IsNot Nothing Then
                oCon.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Uses the same load, add, build and update pattern as the student insert, but writes a single
    ''' universityinfo column.
    ''' </summary>
    Public Function AddUniversityRecord(ByVal universityinfo As String) As Boolean
        Dim oCon As OleDbConnection = Nothing
        Dim oDataAdp As OleDbDataAdapter
        Dim oDataSet As DataSet = New DataSet()
        Try
            oCon = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & m_sDbFullName & ";")
            oCon.Open()
            oDataAdp = New OleDbDataAdapter("SELECT * FROM T_universityinfo", oCon)
            oDataAdp.Fill(oDataSet, "T_universityinfo")
            Dim oComBuilder As OleDbCommandBuilder = New OleDbCommandBuilder(oDataAdp)

            'Add a new record
            Dim oNewRow As DataRow = oDataSet.Tables(0).NewRow
            oNewRow.Item("universityinfo") = universityinfo

            oDataSet.Tables(0).Rows.Add(oNewRow)
            oDataAdp.AcceptChangesDuringUpdate = True

            'Updating
            oDataAdp.Update(oDataSet, "T_universityinfo")

            Return True
        Catch ex As Exception
            APPMODEL.OwnExceptionHandling = True
            LogException(ex)
            Return False
        Finally
            If oCon IsNot Nothing Then
                oCon.Close()
            End If
        End Try
    End Function
End Class
