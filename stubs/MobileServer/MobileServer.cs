// Stand-in for the mobile learning server that pridelio.mobile.MobileClient talks to, which is not
// to be had here. Written from the client's calls: it answers each path of pridelio.mobile.Constants
// with the JSON* shapes, keeps users, profiles, classes, lessons, students' work and uploaded files in
// memory, and serves the file upload and download addresses it hands out. It matches each request's
// verb against the client's own MyHttpMethod values, so it works whatever text those hold.
using System;
using System.Collections.Generic;
using System.Configuration;
using System.IO;
using System.Linq;
using System.Net;
using System.Security.Cryptography;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using Newtonsoft.Json;
using pridelio.mobile;

namespace MobileServer
{
    public class Server
    {
        class Refused : Exception
        {
            public int code;
            public Refused(int code, string message) : base(message) { this.code = code; }
        }

        class User
        {
            public string login;
            public string password;
            public string contactEmail;
            public JSONAddress address;
            public JSONPhone phone;
            public JSONProfile profile;
        }

        class Lesson
        {
            public int id;
            public int classId;
            public int orderNum;
            public long dateCreated;
            public string title;
        }

        class Call
        {
            public string[] args;
            public string body;
            public byte[] raw;
            public HttpListenerRequest request;
            public User user;
            public string device;
        }

        class Route
        {
            public string verb;
            public Regex path;
            public bool open;
            public Func<Call, object> answer;
        }

        readonly string rootUri;
        readonly string schoolName;
        readonly string teacherCode;
        readonly HttpListener listener = new HttpListener();
        readonly List<Route> routes = new List<Route>();
        Thread loop;
        int lastId;

        readonly List<User> users = new List<User>();
        readonly Dictionary<string, KeyValuePair<User, string>> sessions = new Dictionary<string, KeyValuePair<User, string>>();
        readonly Dictionary<int, JSONClassUpdateData> classes = new Dictionary<int, JSONClassUpdateData>();
        readonly Dictionary<int, Dictionary<int, long>> enrolments = new Dictionary<int, Dictionary<int, long>>();
        readonly Dictionary<int, Lesson> lessons = new Dictionary<int, Lesson>();
        readonly Dictionary<string, JSONStudentWorkStatus> work = new Dictionary<string, JSONStudentWorkStatus>();
        readonly Dictionary<string, byte[]> blobs = new Dictionary<string, byte[]>();

        public Server(string rootUri, string schoolName, string teacherCode)
        {
            this.rootUri = rootUri;
            this.schoolName = schoolName;
            this.teacherCode = teacherCode;
            listener.Prefixes.Add(rootUri);

            Open(MyHttpMethod.Get, Constants.Login.TrimEnd('?'), LogIn);
            Open(MyHttpMethod.Get, Constants.ResetPassword, ResetPassword);
            Open(MyHttpMethod.Put, Constants.UserRegister, c => SignUp(c, null));
            Open(MyHttpMethod.Put, Constants.UserActivate, c => SignUp(c, c.args[0]));
            Open(null, "blob/(.+)", Blob);
            On(MyHttpMethod.Delete, Constants.PathSignOut, LogOut);
            On(MyHttpMethod.Put, Constants.PathUserUpdatePassword, ChangeCredentials);
            On(MyHttpMethod.Get, Constants.ProfileUpdate, c => Ok(ProfileOf(OwnProfile(c))));
            On(MyHttpMethod.Put, Constants.ProfileUpdate, ChangeProfile);
            On(MyHttpMethod.Get, Constants.ProfileClasses, ProfileClasses);
            On(MyHttpMethod.Put, Constants.ClassCreate, c => SaveClass(c, null));
            On(MyHttpMethod.Put, Constants.ClassUpdate, c => SaveClass(c, OwnClass(c, 0)));
            On(MyHttpMethod.Delete, Constants.ClassUpdate, DeleteClass);
            On(MyHttpMethod.Get, Constants.ClassActivate, JoinClass);
            On(MyHttpMethod.Get, Constants.ClassStudents, ClassStudents);
            On(MyHttpMethod.Get, Constants.ClassLessonsTeacher, c => Ok(LessonsOf(OwnClass(c, 0).id).Select(l => View(l, null)).ToList()));
            On(MyHttpMethod.Get, Constants.ClassLessonsStudent, ClassLessonsStudent);
            On(MyHttpMethod.Post, Constants.LessonCreate.Substring(Constants.RootUri.Length), CreateLesson);
            On(MyHttpMethod.Put, Constants.LessonRename, RenameLesson);
            On(MyHttpMethod.Delete, Constants.DeleteLesson, c => { DropLesson(OwnLesson(c)); return Ok(null); });
            On(MyHttpMethod.Get, Constants.LessonFiles, c => Files(c, JoinedLesson(c), c.user.profile.id));
            On(MyHttpMethod.Get, Constants.LessonDownload, c => Synced(c, JoinedLesson(c), c.user.profile.id, JSONConstants.statusNew, JSONConstants.statusInProgress));
            On(MyHttpMethod.Post, Constants.LessonUploadTo, c => UploadTo(c, JoinedLesson(c), c.user.profile.id));
            On(MyHttpMethod.Put, Constants.LessonUploadTo, c => Uploaded(c, JoinedLesson(c), c.user.profile.id, JSONConstants.statusInProgress));
            On(MyHttpMethod.Get, Constants.LessonWorkList, LessonWork);
            On(MyHttpMethod.Get, Constants.LessonWorkToReview, c => Files(c, OwnLesson(c), StudentOf(c)));
            On(MyHttpMethod.Get, Constants.LessonDownloadReturn, c => Synced(c, OwnLesson(c), StudentOf(c), JSONConstants.statusCompleted, JSONConstants.statusInReview));
            On(MyHttpMethod.Post, Constants.LessonUploadReturn, c => UploadTo(c, OwnLesson(c), StudentOf(c)));
            On(MyHttpMethod.Put, Constants.LessonUploadReturn, c => Uploaded(c, OwnLesson(c), StudentOf(c), -1));
            On(MyHttpMethod.Get, Constants.LessonReviewed, Reviewed);
        }

        public static void Main()
        {
            Server server = new Server(ConfigurationManager.AppSettings["RootUri"],
                ConfigurationManager.AppSettings["SchoolName"], ConfigurationManager.AppSettings["TeacherActivationCode"]);
            server.Start();
            Console.WriteLine("Mobile server stand-in listening at {0}", server.rootUri);
            Thread.Sleep(Timeout.Infinite);
        }

        public void Start()
        {
            listener.Start();
            loop = new Thread(Serve) { IsBackground = true };
            loop.Start();
        }

        public void Stop()
        {
            listener.Close();
            loop.Join();
        }

        // Path formats turn into patterns: each {n} takes one path segment.
        void Open(string verb, string format, Func<Call, object> answer)
        {
            string pattern = format.Contains("(") ? format : Regex.Replace(Regex.Escape(format), @"\\\{\d}", "([^/]+)");
            routes.Add(new Route { verb = verb, path = new Regex("^" + pattern + "$"), open = true, answer = answer });
        }

        void On(string verb, string format, Func<Call, object> answer)
        {
            Open(verb, format, answer);
            routes[routes.Count - 1].open = false;
        }

        void Serve()
        {
            while (true)
            {
                HttpListenerContext context;
                try
                {
                    context = listener.GetContext();
                }
                catch (Exception)
                {
                    return;
                }
                try
                {
                    Answer(context);
                }
                catch (Exception e)
                {
                    Console.WriteLine(e.Message);
                }
            }
        }

        void Answer(HttpListenerContext context)
        {
            HttpListenerRequest request = context.Request;
            // From the raw address: Mono's request.Url holds the path unescaped, so an escaped # or ? cut it short.
            string path = Uri.UnescapeDataString(new Uri(new Uri(rootUri), request.RawUrl).AbsolutePath).Substring(new Uri(rootUri).AbsolutePath.Length);
            object reply;
            int status = 200;
            try
            {
                Call call = new Call { request = request };
                MemoryStream body = new MemoryStream();
                request.InputStream.CopyTo(body);
                call.raw = body.ToArray();
                call.body = Encoding.UTF8.GetString(call.raw);
                Route route = null;
                foreach (Route r in routes)
                {
                    Match m = r.path.Match(path);
                    if (m.Success && (r.verb == null || r.verb == request.HttpMethod))
                    {
                        route = r;
                        call.args = m.Groups.Cast<Group>().Skip(1).Select(g => g.Value).ToArray();
                        break;
                    }
                }
                if (route == null)
                    throw new Refused(404, "No such request: " + request.HttpMethod + " " + path);
                if (!route.open)
                    SignedIn(call);
                reply = route.answer(call);
            }
            catch (Refused e)
            {
                status = e.code;
                reply = new JSONSimpleResponse { errorCode = e.code, errorMessage = e.Message };
            }
            catch (Exception e)
            {
                status = 400;
                reply = new JSONSimpleResponse { errorCode = 400, errorMessage = e.Message };
            }
            Console.WriteLine("{0} {1} -> {2}", request.HttpMethod, path, status);
            byte[] bytes = reply as byte[] ?? Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(reply));
            context.Response.StatusCode = status;
            context.Response.ContentType = reply is byte[] ? "application/octet-stream" : "application/json";
            context.Response.ContentLength64 = bytes.Length;
            context.Response.OutputStream.Write(bytes, 0, bytes.Length);
            context.Response.Close();
        }

        // The client sends "Pridelio " and the base 64 of the device id and token joined by a colon.
        void SignedIn(Call call)
        {
            string header = call.request.Headers["Authorization"] ?? string.Empty;
            string pair = string.Empty;
            try
            {
                pair = Encoding.ASCII.GetString(Convert.FromBase64String(header.Substring(header.IndexOf(' ') + 1)));
            }
            catch (FormatException)
            {
            }
            string token = pair.Substring(pair.LastIndexOf(Constants.colon) + 1);
            if (!sessions.ContainsKey(token))
                throw new Refused(401, "Not signed in");
            call.user = sessions[token].Key;
            call.device = sessions[token].Value;
        }

        static object Ok(object data)
        {
            return new { errorCode = 0, errorMessage = (string)null, data = data };
        }

        static long Now()
        {
            return MobileTool.ConvertNetDate(DateTime.UtcNow);
        }

        static string Hash(string text)
        {
            using (MD5 md5 = MD5.Create())
                return BitConverter.ToString(md5.ComputeHash(Encoding.ASCII.GetBytes(text))).Replace("-", string.Empty).ToLower();
        }

        T Body<T>(Call call)
        {
            T value = JsonConvert.DeserializeObject<T>(call.body);
            if (value == null)
                throw new Refused(400, "Request body missing");
            return value;
        }

        int Arg(Call call, int index)
        {
            int value;
            if (!int.TryParse(call.args[index], out value))
                throw new Refused(400, "Not a number: " + call.args[index]);
            return value;
        }

        User Find(string login)
        {
            return users.FirstOrDefault(u => string.Equals(u.login, login, StringComparison.OrdinalIgnoreCase));
        }

        User UserOf(int profileId)
        {
            return users.First(u => u.profile.id == profileId);
        }

        #region users and profiles

        object LogIn(Call call)
        {
            User user = Find(call.request.QueryString["LOGIN"]);
            if (user == null || user.password != call.request.QueryString["PASSWORD"])
                throw new Refused(401, "Wrong login or password");
            string token = Guid.NewGuid().ToString("N");
            sessions[token] = new KeyValuePair<User, string>(user, call.request.QueryString["DEVICEID"]);
            return Ok(new JSONLoginData { token = token, name = user.profile.name, profiles = new List<JSONProfile> { user.profile } });
        }

        object LogOut(Call call)
        {
            foreach (string token in sessions.Where(s => s.Value.Key == call.user).Select(s => s.Key).ToList())
                sessions.Remove(token);
            return Ok(null);
        }

        // There is no mail here: the new password goes to the server's output.
        object ResetPassword(Call call)
        {
            User user = Find(call.args[0]);
            if (user == null)
                throw new Refused(404, "Unknown login");
            string password = Guid.NewGuid().ToString("N").Substring(0, 8);
            user.password = Hash(password);
            Console.WriteLine("Mail to {0}: your new password is {1}", user.login, password);
            return Ok(null);
        }

        object SignUp(Call call, string activationCode)
        {
            JSONSignUpRequest request = Body<JSONSignUpRequest>(call);
            if (activationCode != null && activationCode != teacherCode)
                throw new Refused(403, "Unknown activation code");
            if (string.IsNullOrEmpty(request.login) || string.IsNullOrEmpty(request.name))
                throw new Refused(400, "Name and login are needed");
            if (Find(request.login) != null)
                throw new Refused(409, "Login already taken");
            JSONProfile profile = new JSONProfile { id = ++lastId, name = request.name, type = JSONConstants.typeStudent };
            if (activationCode != null)
            {
                profile.type = JSONConstants.typeTeacher;
                profile.schoolId = 1;
                profile.schoolName = schoolName;
                profile.schoolCode = teacherCode;
                profile.hasActiveContract = true;
            }
            users.Add(new User { login = request.login, password = request.password, contactEmail = request.login, profile = profile });
            return Ok(null);
        }

        // A new password and a new login share one path; the body tells which is asked for.
        object ChangeCredentials(Call call)
        {
            JSONChangePasswdRequest request = Body<JSONChangePasswdRequest>(call);
            string login = Body<JSONChangeLoginRequest>(call).login;
            if (request.password != call.user.password)
                throw new Refused(403, "Wrong password");
            if (login != null)
            {
                if (login == string.Empty || Find(login) != null)
                    throw new Refused(409, "Login already taken");
                call.user.login = login;
            }
            if (request.newPassword != null)
                call.user.password = request.newPassword;
            return Ok(null);
        }

        User OwnProfile(Call call)
        {
            if (Arg(call, 0) != call.user.profile.id)
                throw new Refused(403, "Not your profile");
            return call.user;
        }

        JSONUserProfile ProfileOf(User user)
        {
            return new JSONUserProfile
            {
                login = user.login,
                name = user.profile.name,
                contactEmail = user.contactEmail,
                schoolName = user.profile.schoolName,
                address = user.address,
                phone = user.phone,
                contractStatus = user.profile.hasActiveContract ? "active" : "none"
            };
        }

        object ChangeProfile(Call call)
        {
            User user = OwnProfile(call);
            JSONChangeProfileRequest request = Body<JSONChangeProfileRequest>(call);
            if (string.IsNullOrEmpty(request.name))
                throw new Refused(400, "A name is needed");
            user.profile.name = request.name;
            user.contactEmail = request.contactEmail;
            user.address = request.address;
            user.phone = request.phone;
            return Ok(null);
        }

        #endregion

        #region classes

        JSONClass ClassOf(JSONClassUpdateData data)
        {
            User teacher = UserOf(data.teacher.id);
            return new JSONClass
            {
                id = data.id,
                title = data.title,
                description = data.description,
                school = new JSONSchool { name = teacher.profile.schoolName },
                teacher = new JSONTeacher { name = teacher.profile.name, contactEmail = teacher.contactEmail },
                startDate = data.startDate,
                endDate = data.endDate,
                activationCode = data.activationCode
            };
        }

        object ProfileClasses(Call call)
        {
            int id = OwnProfile(call).profile.id;
            return Ok(classes.Values.Where(c => c.teacher.id == id || enrolments[c.id].ContainsKey(id)).Select(ClassOf).ToList());
        }

        JSONClassUpdateData OwnClass(Call call, int index)
        {
            JSONClassUpdateData data;
            if (!classes.TryGetValue(Arg(call, index), out data))
                throw new Refused(404, "Unknown class");
            if (data.teacher.id != call.user.profile.id)
                throw new Refused(403, "Not your class");
            return data;
        }

        object SaveClass(Call call, JSONClassUpdateData data)
        {
            if (call.user.profile.type != JSONConstants.typeTeacher)
                throw new Refused(403, "Only teachers keep classes");
            JSONClassUpdateRequest request = Body<JSONClassUpdateRequest>(call);
            if (string.IsNullOrEmpty(request.title))
                throw new Refused(400, "A title is needed");
            if (data == null)
            {
                data = new JSONClassUpdateData { id = ++lastId, teacher = new JSONTeacherId { id = call.user.profile.id } };
                data.activationCode = Guid.NewGuid().ToString("N").Substring(0, 8).ToUpper();
                classes[data.id] = data;
                enrolments[data.id] = new Dictionary<int, long>();
            }
            data.title = request.title;
            data.description = request.description;
            data.startDate = request.startDate;
            data.endDate = request.endDate;
            return Ok(data);
        }

        object DeleteClass(Call call)
        {
            JSONClassUpdateData data = OwnClass(call, 0);
            foreach (Lesson lesson in LessonsOf(data.id).ToList())
                DropLesson(lesson);
            classes.Remove(data.id);
            enrolments.Remove(data.id);
            return Ok(null);
        }

        object JoinClass(Call call)
        {
            if (call.user.profile.type != JSONConstants.typeStudent)
                throw new Refused(403, "Only students join classes");
            JSONClassUpdateData data = classes.Values.FirstOrDefault(c => c.activationCode == call.args[0]);
            if (data == null)
                throw new Refused(404, "Unknown class code");
            if (!enrolments[data.id].ContainsKey(call.user.profile.id))
                enrolments[data.id][call.user.profile.id] = Now();
            return Ok(ClassOf(data));
        }

        object ClassStudents(Call call)
        {
            return Ok(enrolments[OwnClass(call, 0).id].Select(e => new JSONStudent
            {
                id = e.Key,
                name = UserOf(e.Key).profile.name,
                contactEmail = UserOf(e.Key).contactEmail,
                classActivationDate = e.Value
            }).ToList());
        }

        object ClassLessonsStudent(Call call)
        {
            int id = Arg(call, 0);
            if (!enrolments.ContainsKey(id) || !enrolments[id].ContainsKey(call.user.profile.id))
                throw new Refused(403, "Not your class");
            return Ok(LessonsOf(id).Select(l => View(l, WorkOf(l, call.user.profile.id))).ToList());
        }

        #endregion

        #region lessons and work

        IEnumerable<Lesson> LessonsOf(int classId)
        {
            return lessons.Values.Where(l => l.classId == classId).OrderBy(l => l.orderNum);
        }

        Lesson LessonOf(Call call)
        {
            Lesson lesson;
            if (!lessons.TryGetValue(Arg(call, 0), out lesson))
                throw new Refused(404, "Unknown lesson");
            return lesson;
        }

        Lesson OwnLesson(Call call)
        {
            Lesson lesson = LessonOf(call);
            if (classes[lesson.classId].teacher.id != call.user.profile.id)
                throw new Refused(403, "Not your lesson");
            return lesson;
        }

        Lesson JoinedLesson(Call call)
        {
            Lesson lesson = LessonOf(call);
            if (!enrolments[lesson.classId].ContainsKey(call.user.profile.id))
                throw new Refused(403, "Not your lesson");
            return lesson;
        }

        // The student named after the lesson in a teacher's request, who must be in its class.
        int StudentOf(Call call)
        {
            int id = Arg(call, 1);
            if (!enrolments[lessons[Arg(call, 0)].classId].ContainsKey(id))
                throw new Refused(404, "Unknown student");
            return id;
        }

        JSONStudentWorkStatus WorkOf(Lesson lesson, int studentId)
        {
            string key = lesson.id + "/" + studentId;
            if (!work.ContainsKey(key))
                work[key] = new JSONStudentWorkStatus { studentId = studentId, status = JSONConstants.statusNew };
            work[key].studentName = UserOf(studentId).profile.name;
            return work[key];
        }

        static JSONLesson View(Lesson lesson, JSONStudentWorkStatus state)
        {
            JSONLesson view = new JSONLesson { id = lesson.id, lessonId = lesson.id, orderNum = lesson.orderNum, dateCreated = lesson.dateCreated, title = lesson.title };
            if (state != null)
            {
                view.status = state.status;
                view.lastSyncedDeviceId = state.lastSyncedDeviceId;
                view.lastSyncedDate = state.lastSyncedDate;
                view.reviewDate = state.reviewDate;
                view.completedDate = state.completedDate;
            }
            return view;
        }

        // The lesson's own files sit under lesson/<id>/, a student's work under work/<id>/<student>/.
        static string WorkFolder(Lesson lesson, int studentId)
        {
            return "work/" + lesson.id + "/" + studentId + "/";
        }

        string BlobUri(string key)
        {
            return rootUri + "blob/" + string.Join("/", key.Split('/').Select(Uri.EscapeDataString));
        }

        object CreateLesson(Call call)
        {
            Dictionary<string, string> fields = new Dictionary<string, string>();
            string fileName = null;
            byte[] file = null;
            Encoding latin1 = Encoding.GetEncoding(28591);
            string contentType = call.request.ContentType ?? string.Empty;
            string boundary = "--" + contentType.Substring(contentType.IndexOf("boundary=") + 9);
            foreach (string part in latin1.GetString(call.raw).Split(new string[] { boundary }, StringSplitOptions.None))
            {
                int head = part.IndexOf("\r\n\r\n");
                Match name = Regex.Match(part, "name=\"([^\"]*)\"(; filename=\"([^\"]*)\")?");
                if (head < 0 || !name.Success)
                    continue;
                string content = part.Substring(head + 4, part.Length - head - 4 - (part.EndsWith("\r\n") ? 2 : 0));
                if (name.Groups[3].Success)
                {
                    fileName = Path.GetFileName(Encoding.UTF8.GetString(latin1.GetBytes(name.Groups[3].Value)));
                    file = latin1.GetBytes(content);
                }
                else
                    fields[name.Groups[1].Value] = Encoding.UTF8.GetString(latin1.GetBytes(content));
            }
            if (file == null || !fields.ContainsKey("title") || !fields.ContainsKey("classId"))
                throw new Refused(400, "A title, a class and a file are needed");
            call.args = new string[] { fields["classId"] };
            int classId = OwnClass(call, 0).id;
            Lesson lesson = new Lesson { id = ++lastId, classId = classId, title = fields["title"], dateCreated = Now() };
            lesson.orderNum = LessonsOf(classId).Count() + 1;
            lessons[lesson.id] = lesson;
            blobs["lesson/" + lesson.id + "/" + fileName] = file;
            return Ok(null);
        }

        object RenameLesson(Call call)
        {
            Lesson lesson = OwnLesson(call);
            string title = Body<JSONLessonEditRequest>(call).title;
            if (string.IsNullOrEmpty(title))
                throw new Refused(400, "A title is needed");
            lesson.title = title;
            return Ok(new JSONLessonData { id = lesson.id, lessonId = lesson.id });
        }

        void DropLesson(Lesson lesson)
        {
            lessons.Remove(lesson.id);
            foreach (string key in work.Keys.Where(k => k.StartsWith(lesson.id + "/")).ToList())
                work.Remove(key);
            foreach (string key in blobs.Keys.Where(k => k.StartsWith("lesson/" + lesson.id + "/") || k.StartsWith("work/" + lesson.id + "/")).ToList())
                blobs.Remove(key);
        }

        // A student gets the lesson's files with the own work over them; a teacher gets the work.
        object Files(Call call, Lesson lesson, int studentId)
        {
            Dictionary<string, string> keys = new Dictionary<string, string>();
            foreach (string prefix in new string[] { "lesson/" + lesson.id + "/", WorkFolder(lesson, studentId) })
                foreach (string key in blobs.Keys.Where(k => k.StartsWith(prefix)))
                    if (prefix.StartsWith("work") || call.user.profile.type == JSONConstants.typeStudent)
                        keys[key.Substring(prefix.Length)] = key;
            return Ok(new JSONFilesData { files = keys.Select(k => new JSONFile { name = k.Key, uri = BlobUri(k.Value), size = blobs[k.Value].Length }).ToList() });
        }

        // A download moves the work from one status to the next.
        object Synced(Call call, Lesson lesson, int studentId, int from, int to)
        {
            JSONStudentWorkStatus state = WorkOf(lesson, studentId);
            if (state.status == from)
                state.status = to;
            if (call.user.profile.id == studentId)
            {
                state.lastSyncedDate = Now();
                state.lastSyncedDeviceId = call.device;
            }
            return Ok(View(lesson, state));
        }

        object UploadTo(Call call, Lesson lesson, int studentId)
        {
            return Ok(new JSONUploadData
            {
                files = Body<JSONUploadRequest>(call).files.Select(f => new JSONUploadDataFile
                {
                    name = f.name,
                    uri = BlobUri(WorkFolder(lesson, studentId) + Path.GetFileName(f.name))
                }).ToList()
            });
        }

        // The upload is told complete: complete marks the work completed, else it takes the status given.
        object Uploaded(Call call, Lesson lesson, int studentId, int status)
        {
            JSONStudentWorkStatus state = WorkOf(lesson, studentId);
            if (Body<JSONUploadCompleteRequest>(call).complete)
            {
                state.status = JSONConstants.statusCompleted;
                state.completedDate = Now();
            }
            else if (status >= 0)
                state.status = status;
            if (call.user.profile.id == studentId)
            {
                state.lastSyncedDate = Now();
                state.lastSyncedDeviceId = call.device;
            }
            return Ok(View(lesson, state));
        }

        object LessonWork(Call call)
        {
            Lesson lesson = OwnLesson(call);
            return Ok(enrolments[lesson.classId].Keys.Select(id => WorkOf(lesson, id)).ToList());
        }

        object Reviewed(Call call)
        {
            Lesson lesson = OwnLesson(call);
            JSONStudentWorkStatus state = WorkOf(lesson, StudentOf(call));
            state.status = JSONConstants.statusReviewed;
            state.reviewDate = Now();
            return Ok(View(lesson, state));
        }

        // Files handed out above are read with GET and stored with any other verb.
        object Blob(Call call)
        {
            string key = call.args[0];
            if (call.request.HttpMethod != "GET")
            {
                blobs[key] = call.raw;
                return new byte[0];
            }
            if (!blobs.ContainsKey(key))
                throw new Refused(404, "No such file");
            return blobs[key];
        }

        #endregion
    }
}
