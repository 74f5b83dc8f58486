using System.Configuration;

namespace pridelio.mobile
{
    /// <summary>
    /// The server's root and the request paths MobileClient formats with its ids. The root comes
    /// from the RootUri setting of the running program's configuration.
    /// </summary>
    public static class Constants
    {
        public static string RootUri = ConfigurationManager.AppSettings["RootUri"];

        // The lesson upload posts to a whole address, not to a path under the root.
        public static string LessonCreate { get { return RootUri + "lesson"; } }

        public const string colon = ":";
        public const string PasswordPassedFile = "password.passed";

        public const string Login = "user/login?";
        public const string PathSignOut = "user/logout";
        public const string ResetPassword = "user/reset/{0}";
        public const string UserRegister = "user/register";
        public const string UserActivate = "user/activate/{0}";
        public const string PathUserUpdatePassword = "user/credentials";
        public const string ProfileUpdate = "profile/{0}";
        public const string ProfileClasses = "profile/{0}/classes";

        public const string ClassCreate = "class";
        public const string ClassUpdate = "class/{0}";
        public const string ClassActivate = "class/activate/{0}";
        public const string ClassStudents = "class/{0}/students";
        public const string ClassLessonsStudent = "class/{0}/lessons/student";
        public const string ClassLessonsTeacher = "class/{0}/lessons/teacher";

        public const string LessonRename = "lesson/{0}";
        public const string DeleteLesson = "lesson/{0}";
        public const string LessonFiles = "lesson/{0}/files";
        public const string LessonDownload = "lesson/{0}/download";
        public const string LessonUploadTo = "lesson/{0}/upload";
        public const string LessonWorkList = "lesson/{0}/work";
        public const string LessonWorkToReview = "lesson/{0}/work/{1}/files";
        public const string LessonDownloadReturn = "lesson/{0}/work/{1}/download";
        public const string LessonUploadReturn = "lesson/{0}/work/{1}/upload";
        public const string LessonReviewed = "lesson/{0}/work/{1}/reviewed";
    }
}
