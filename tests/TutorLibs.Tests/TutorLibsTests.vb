Imports System.IO
Imports System.Threading
Imports ICSharpCode.SharpZipLib.Zip
Imports NCommon
Imports Xunit

Public Class NZipTests

    ' The log collection zips a folder whose log file is still open for writing.
    <Fact>
    Public Sub AsyncZipStoresTheFolderUnderItsNameAndReportsSuccess()
        Dim root As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Dim logs As String = Path.Combine(root, "Logs")
        Directory.CreateDirectory(Path.Combine(logs, "Old"))
        File.WriteAllText(Path.Combine(logs, "Old", "a.log"), "first")
        Dim zipFile As String = Path.Combine(root, "logs.zip")
        Try
            Dim result As TError = TError.EFailed
            Dim reported As String = Nothing
            Dim done As New ManualResetEvent(False)
            Using openLog As New FileStream(Path.Combine(logs, "b.log"), FileMode.Create, FileAccess.Write, FileShare.Read)
                openLog.Write(New Byte() {65, 66}, 0, 2)
                openLog.Flush()
                Dim zip As New NZip.CZip(zipFile, "", New String() {logs}, Sub(err, filename)
                                                                              result = err
                                                                              reported = filename
                                                                              done.Set()
                                                                          End Sub)
                zip.AsyncZip()
                Assert.True(done.WaitOne(10000))
            End Using

            Assert.Equal(TError.SUCCESS, result)
            Assert.Equal(zipFile, reported)
            Using archive As New ZipFile(zipFile)
                Dim entry As ZipEntry = archive.GetEntry("Logs/Old/a.log")
                Assert.NotNull(entry)
                Assert.Equal("first", New StreamReader(archive.GetInputStream(entry)).ReadToEnd())
                Assert.Equal("AB", New StreamReader(archive.GetInputStream(archive.GetEntry("Logs/b.log"))).ReadToEnd())
            End Using
        Finally
            Directory.Delete(root, True)
        End Try
    End Sub

    <Fact>
    Public Sub AsyncZipReportsAFailureWhenTheZipCannotBeWritten()
        Dim done As New ManualResetEvent(False)
        Dim result As TError = TError.ENoError
        Dim target As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"), "missing", "x.zip")
        Dim zip As New NZip.CZip(target, "", New String() {Path.GetTempPath()}, Sub(err, filename)
                                                                                   result = err
                                                                                   done.Set()
                                                                               End Sub)
        zip.AsyncZip()
        Assert.True(done.WaitOne(10000))
        Assert.Equal(TError.EFailed, result)
    End Sub

End Class

Public Class EnvironmentVariableParserTests

    <Fact>
    Public Sub SubstitutesSetVariablesWhateverTheirCaseAndLeavesUnknownOnes()
        Environment.SetEnvironmentVariable("TUTORLIBS_TEST_DIR", "/srv/share")
        Try
            Dim parser As New EnvironmentVariableParser.Parser
            Assert.Equal("/srv/share/Tutor %TUTORLIBS_NOT_SET%", parser.SubstituteEnvironmentVariables("%tutorlibs_test_dir%/Tutor %TUTORLIBS_NOT_SET%"))
        Finally
            Environment.SetEnvironmentVariable("TUTORLIBS_TEST_DIR", Nothing)
        End Try
    End Sub

End Class

Public Class LicenceTests

    ' The content keys and the unbound-token notice rest on what the licence lookup finds: nothing.
    <Fact>
    Public Sub NoContentLicenceIsEverFound()
        Dim licenses = DRM.LicenseHelper.GetLicenses(New String() {"CONTENT_CLASSROOM", "CONTENT_BOTH", "CONTENT_TUTOR"})
        Assert.Empty(licenses)
        Assert.Empty(DRM.LicenseHelper.GetContentKeys(licenses, New String() {"CONTENT_CLASSROOM"}))
        Assert.False(DRM.LicenseHelper.IsUnboundTokensPresent(licenses))
    End Sub

End Class

Public Class ContentTests

    ' The student icon's tooltip lists the lesson a student reports.
    <Fact>
    Public Sub LessonInfoReadsTheLessonAStudentReports()
        Dim lesson As New ContentWindow2.LessonInfo("<Lesson Title=""Unit 1""><Exercise Title=""Verbs"" Score=""3"" TotalScore=""5"" Status=""2"" /><Exercise Title=""Nouns"" /></Lesson>")
        Assert.Equal("Unit 1", lesson.Title)
        Assert.Equal(2, lesson.Exercises.Length)
        Assert.Equal(3, lesson.Exercises(0).Score)
        Assert.Equal(2, lesson.Exercises(0).Status)
        Assert.Equal(0, lesson.Exercises(1).TotalScore)
    End Sub

    ' The activity list adds the custom activities found in the settings folder.
    <Fact>
    Public Sub CustomActivitiesAreReadFromTheirFilesInNameOrder()
        Dim folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Assert.Null(CustomActivityLogic.Methods.GetCustomActivitiesList(folder))
        Directory.CreateDirectory(folder)
        Try
            File.WriteAllText(Path.Combine(folder, "b.activity"), "<CustomActivity Id=""quiz"" Name=""Quiz"" />")
            File.WriteAllText(Path.Combine(folder, "a.activity"), "<CustomActivity Id=""dictation"" Name=""Dictation"" />")
            File.WriteAllText(Path.Combine(folder, "settings.xml"), "<Settings />")
            Dim activities = CustomActivityLogic.Methods.GetCustomActivitiesList(folder)
            Assert.Equal(New String() {"dictation", "quiz"}, activities.Select(Function(a) a.Id).ToArray())
            Assert.Equal("Quiz", activities(1).Name)
        Finally
            Directory.Delete(folder, True)
        End Try
    End Sub

End Class
