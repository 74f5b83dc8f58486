using System;
using System.IO;
using System.Linq;
using System.Net;
using pridelio.mobile;
using Xunit;

namespace prideliomobile.Tests
{
    [Collection("server")]
    public class AccountTests : ServerTests
    {
        [Fact]
        public void LogsInWithTheRightPasswordAndRefusesAWrongOne()
        {
            MobileClient client = Client();
            string login = NewLogin();
            client.RegisterStudent("Ann", login, "secret", Device);

            JSONLoginResponse wrong = client.Login(login, "guess", Device);
            Assert.Equal(401, wrong.errorCode);
            Assert.Null(client.authorizationKey);

            JSONLoginResponse right = client.Login(login, "secret", Device);
            Assert.Equal(0, right.errorCode);
            Assert.NotNull(client.authorizationKey);
            Assert.Equal("Ann", client.userProfile.name);
            Assert.Equal(JSONConstants.typeStudent, client.userProfile.type);
        }

        [Fact]
        public void SignsUpTeachersWithTheSchoolCodeAndStudentsWithout()
        {
            MobileClient client = Client();
            string login = NewLogin();
            Assert.Equal(403, client.RegisterTeacher("Tom", login, "pw", "WRONG", Device).errorCode);
            Assert.Equal(0, client.RegisterTeacher("Tom", login, "pw", ServerFixture.TeacherCode, Device).errorCode);
            Assert.Equal(409, client.RegisterStudent("Tom again", login, "pw", Device).errorCode);
            client.Login(login, "pw", Device);
            Assert.Equal(JSONConstants.typeTeacher, client.userProfile.type);
            Assert.Equal("Test School", client.userProfile.schoolName);

            MobileClient student = SignedIn(false, "Sue");
            Assert.Equal(JSONConstants.typeStudent, student.userProfile.type);
        }

        [Fact]
        public void ResetsThePasswordOfAKnownLoginOnly()
        {
            MobileClient client = Client();
            string login = NewLogin();
            client.RegisterStudent("Ann", login, "secret", Device);

            Assert.Equal(404, client.ResetPassword(NewLogin()).errorCode);
            Assert.Equal(0, client.ResetPassword(login).errorCode);
            Assert.Equal(401, client.Login(login, "secret", Device).errorCode);
        }

        [Fact]
        public void LogsInAndResetsALoginHoldingQueryCharacters()
        {
            MobileClient client = Client();
            string login = "ann+fr&x=1#" + NewLogin();
            client.RegisterStudent("Ann", login, "secret", Device);

            Assert.Equal(0, client.Login(login, "secret", Device).errorCode);
            Assert.Equal(0, client.ResetPassword(login).errorCode);
        }

        [Fact]
        public void LogoutEndsTheSessionOnTheServer()
        {
            MobileClient client = SignedIn(false, "Ann");
            string key = client.authorizationKey;
            client.Logout();
            Assert.Null(client.authorizationKey);

            client.authorizationKey = key;
            Assert.Equal(401, client.ProfileClasses(client.userProfile.id).errorCode);
        }

        [Fact]
        public void ShowsAndChangesTheProfile()
        {
            MobileClient client = SignedIn(false, "Ann");
            JSONUserProfile profile = client.UserProfile(client.userProfile.id).data;
            Assert.Equal("Ann", profile.name);

            JSONChangeProfileRequest change = new JSONChangeProfileRequest
            {
                name = "Ann Lee",
                contactEmail = "ann@home.test",
                address = new JSONAddress { street = "1 Main St", city = "Lyon", postCode = "69001", stateId = "FR" },
                phone = new JSONPhone { number = "0102030405" }
            };
            Assert.Equal(0, client.ChangeProfileInfo(client.userProfile.id, change).errorCode);
            profile = client.UserProfile(client.userProfile.id).data;
            Assert.Equal(new[] { "Ann Lee", "ann@home.test", "Lyon", "0102030405" },
                new[] { profile.name, profile.contactEmail, profile.address.city, profile.phone.number });

            Assert.Equal(403, client.UserProfile(client.userProfile.id + 1000).errorCode);
        }

        [Fact]
        public void ChangesThePasswordOnlyWithTheCurrentOne()
        {
            MobileClient client = Client();
            string login = NewLogin();
            client.RegisterStudent("Ann", login, "secret", Device);
            client.Login(login, "secret", Device);

            Assert.Equal(403, client.ChangePassword("guess", "newer").errorCode);
            Assert.Equal(0, client.ChangePassword("secret", "newer").errorCode);
            Assert.Equal(401, Client().Login(login, "secret", Device).errorCode);
            Assert.Equal(0, Client().Login(login, "newer", Device).errorCode);
        }

        [Fact]
        public void ChangesTheLoginWithThePassword()
        {
            MobileClient client = Client();
            string login = NewLogin(), newLogin = NewLogin();
            client.RegisterStudent("Ann", login, "secret", Device);
            client.Login(login, "secret", Device);

            Assert.Equal(403, client.ChangeLogin(newLogin, "guess").errorCode);
            Assert.Equal(0, client.ChangeLogin(newLogin, "secret").errorCode);
            Assert.Equal(401, Client().Login(login, "secret", Device).errorCode);
            Assert.Equal(0, Client().Login(newLogin, "secret", Device).errorCode);
        }
    }

    [Collection("server")]
    public class ClassTests : ServerTests
    {
        [Fact]
        public void TeacherCreatesEditsAndDeletesClasses()
        {
            MobileClient teacher = SignedIn(true, "Ms Teach");
            long start = MobileTool.ConvertNetDate(new DateTime(2024, 9, 2)), end = MobileTool.ConvertNetDate(new DateTime(2025, 6, 30));
            JSONClassUpdateResponse created = teacher.CreateClass("French 1", "Beginners", start, end);
            Assert.Equal(0, created.errorCode);
            Assert.False(string.IsNullOrEmpty(created.data.activationCode));

            JSONClass listed = teacher.ProfileClasses(teacher.userProfile.id).data.Single();
            Assert.Equal("French 1", listed.title);
            Assert.Equal("Ms Teach", listed.teacher.name);
            Assert.Equal(new DateTime(2024, 9, 2), MobileTool.ConvertJavaDate(listed.startDate));

            Assert.Equal(0, teacher.UpdateClass(listed.id, "French 2", "Next year", start, end).errorCode);
            Assert.Equal("French 2", teacher.ProfileClasses(teacher.userProfile.id).data.Single().title);

            Assert.Equal(0, teacher.DeleteClass(listed.id).errorCode);
            Assert.Empty(teacher.ProfileClasses(teacher.userProfile.id).data);
        }

        [Fact]
        public void StudentJoinsByCodeAndTheTeacherListsThem()
        {
            MobileClient teacher = SignedIn(true, "Ms Teach");
            MobileClient student = SignedIn(false, "Sam Student");
            JSONClass cls = CreateClass(teacher, "French 1");

            Assert.Equal(404, student.ActivateClass("NOSUCHCODE").errorCode);
            JSONClassActivationResponse joined = student.ActivateClass(cls.activationCode);
            Assert.Equal(0, joined.errorCode);
            Assert.Equal(cls.id, joined.data.id);
            Assert.Equal(cls.id, student.ProfileClasses(student.userProfile.id).data.Single().id);

            JSONStudent listed = teacher.ClassStudents(cls.id).data.Single();
            Assert.Equal(student.userProfile.id, listed.id);
            Assert.Equal("Sam Student", listed.name);
            Assert.Equal(403, student.ClassStudents(cls.id).errorCode);
        }

        [Fact]
        public void TeacherUploadsRenamesAndDeletesALesson()
        {
            MobileClient teacher, student;
            JSONClass cls;
            JSONLesson lesson;
            Classroom(out teacher, out student, out cls, out lesson);
            Assert.Equal(JSONConstants.statusNew, student.ClassLessonsStudent(cls.id).data.Single().status);

            Assert.Equal(0, teacher.RenameLesson(lesson.lessonId, "Unit 3 - food").errorCode);
            Assert.Equal("Unit 3 - food", teacher.ClassLessonsTeacher(cls.id).data.Single().title);

            Assert.Equal(0, teacher.DeleteLesson(lesson.lessonId).errorCode);
            Assert.Empty(teacher.ClassLessonsTeacher(cls.id).data);
        }

        [Fact]
        public void ALessonSentToADeletedClassGetsTheServersRefusal()
        {
            MobileClient teacher = SignedIn(true, "Ms Teach");
            JSONClass cls = CreateClass(teacher, "French 1");
            teacher.DeleteClass(cls.id);
            Directory.CreateDirectory(teacher.localStorage);
            string file = Path.Combine(teacher.localStorage, "Unit3.txt");
            File.WriteAllText(file, "lesson text");

            teacher.UploadClassLesson(file, "Unit3.txt", cls.id, "Unit 3");
            JSONSimpleResponse sent = null;
            for (int i = 0; i < 100 && sent == null; i++)
            {
                System.Threading.Thread.Sleep(50);
                sent = teacher.GetLessonSendResponse();
            }
            Assert.Equal(404, sent.errorCode);
        }
    }

    [Collection("server")]
    public class WorkTests : ServerTests
    {
        static string WorkFolder(MobileClient client, JSONLesson lesson, string folder)
        {
            return Path.Combine(client.localStorage, client.userProfile.id.ToString(), lesson.lessonId.ToString(), folder);
        }

        static JSONLesson StudentLesson(MobileClient student, JSONClass cls)
        {
            return student.ClassLessonsStudent(cls.id).data.Single();
        }

        [Fact]
        public void StudentDownloadsSubmitsAndCompletesALesson()
        {
            MobileClient teacher, student;
            JSONClass cls;
            JSONLesson lesson;
            Classroom(out teacher, out student, out cls, out lesson);

            Assert.Equal(0, student.DownloadLessonFiles(lesson.lessonId, lesson.password).errorCode);
            string folder = WorkFolder(student, lesson, "studentWork");
            Assert.Equal("lesson text", File.ReadAllText(Path.Combine(folder, "Unit3.txt")));
            Assert.Equal(JSONConstants.statusInProgress, StudentLesson(student, cls).status);

            File.WriteAllText(Path.Combine(folder, "answer.txt"), "my answer");
            // A file whose upload fails ends the upload with its error; the lesson stays as it was.
            HttpListener gateway = Gateway(Constants.RootUri + "blob/work/");
            try
            {
                Assert.NotEqual(0, student.UploadLessonFiles(lesson.lessonId, true).errorCode);
                Assert.Equal(JSONConstants.statusInProgress, StudentLesson(student, cls).status);
            }
            finally
            {
                gateway.Close();
            }
            Assert.Equal(0, student.UploadLessonFiles(lesson.lessonId, false).errorCode);
            JSONLesson state = StudentLesson(student, cls);
            Assert.Equal(JSONConstants.statusInProgress, state.status);
            Assert.True(state.lastSyncedDate > 0);
            Assert.Equal(Device, state.lastSyncedDeviceId);

            Assert.Equal(0, student.UploadLessonFiles(lesson.lessonId, true).errorCode);
            state = StudentLesson(student, cls);
            Assert.Equal(JSONConstants.statusCompleted, state.status);
            Assert.True(state.completedDate > 0);
        }

        [Fact]
        public void TeacherDownloadsReturnsCompletesAndReviewsAStudentsWork()
        {
            MobileClient teacher, student;
            JSONClass cls;
            JSONLesson lesson;
            Classroom(out teacher, out student, out cls, out lesson);
            student.DownloadLessonFiles(lesson.lessonId, lesson.password);
            File.WriteAllText(Path.Combine(WorkFolder(student, lesson, "studentWork"), "answer.txt"), "my answer");
            student.UploadLessonFiles(lesson.lessonId, true);
            int sid = student.userProfile.id;

            JSONStudentWorkStatus work = teacher.LessonWorkToReview(lesson.lessonId).data.Single();
            Assert.Equal(new object[] { sid, "Sam Student", JSONConstants.statusCompleted }, new object[] { work.studentId, work.studentName, work.status });

            Assert.Equal(0, teacher.DownloadLessonFiles(lesson.lessonId, sid, lesson.password).errorCode);
            string folder = WorkFolder(teacher, lesson, sid.ToString());
            Assert.Equal("my answer", File.ReadAllText(Path.Combine(folder, "answer.txt")));
            Assert.Equal(JSONConstants.statusInReview, StudentLesson(student, cls).status);

            File.WriteAllText(Path.Combine(folder, "answer.txt"), "my answer - well done");
            Assert.Equal(0, teacher.UploadLessonFiles(lesson.lessonId, sid, false).errorCode);
            Assert.Equal(JSONConstants.statusInReview, StudentLesson(student, cls).status);
            student.DownloadLessonFiles(lesson.lessonId, lesson.password);
            Assert.Equal("my answer - well done", File.ReadAllText(Path.Combine(WorkFolder(student, lesson, "studentWork"), "answer.txt")));

            Assert.Equal(0, teacher.UploadLessonFiles(lesson.lessonId, sid, true).errorCode);
            Assert.Equal(JSONConstants.statusCompleted, StudentLesson(student, cls).status);

            Assert.Equal(0, teacher.MarkLessonReviewed(lesson.lessonId, sid).errorCode);
            JSONLesson state = StudentLesson(student, cls);
            Assert.Equal(JSONConstants.statusReviewed, state.status);
            Assert.True(state.reviewDate > 0);
        }

        [Fact]
        public void ServerErrorsReachTheCallerAsCodeAndMessage()
        {
            MobileClient client = Client();
            JSONProfileClassesResponse anonymous = client.ProfileClasses(1);
            Assert.Equal(401, anonymous.errorCode);
            Assert.Equal("Not signed in", anonymous.errorMessage);

            MobileClient student = SignedIn(false, "Sam");
            Assert.Equal(403, student.CreateClass("Mine", "", 0, 0).errorCode);
            JSONUploadCompleteResponse upload = student.UploadLessonFiles(new string[0], 99999, false);
            Assert.Equal(404, upload.errorCode);
            Assert.Equal("Unknown lesson", upload.errorMessage);
        }

        [Fact]
        public void AnUnreachableServerGivesNoResponse()
        {
            string root = Constants.RootUri;
            try
            {
                Constants.RootUri = "http://127.0.0.1:1/";
                MobileClient client = Client();
                Assert.Null(client.Login("ann@school.test", "secret", Device));
                Assert.Null(client.authorizationKey);
                Assert.Null(client.ResetPassword("ann@school.test"));
                Assert.Null(client.UploadLessonFiles(new string[0], 1, false));
            }
            finally
            {
                Constants.RootUri = root;
            }
        }

        [Fact]
        public void AnErrorWithoutBodyGivesNoResponse()
        {
            string root = Constants.RootUri;
            HttpListener gateway = Gateway(root + "gateway/");
            try
            {
                Constants.RootUri = root + "gateway/";
                MobileClient client = Client();
                Assert.Null(client.Login("ann@school.test", "secret", Device));
                Assert.Null(client.UploadLessonFiles(new string[0], 1, false));
            }
            finally
            {
                Constants.RootUri = root;
                gateway.Close();
            }
        }
    }
}
