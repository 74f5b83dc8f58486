using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using pridelio.mobile;
using Xunit;

namespace prideliomobile.Tests
{
    // One server stand-in on a free local port for every test: the client reads its root from the
    // static Constants.RootUri, so the tests that use it run in one collection.
    public class ServerFixture : IDisposable
    {
        public const string TeacherCode = "TEACH";
        public MobileServer.Server Server;

        public ServerFixture()
        {
            TcpListener probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            int port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            Constants.RootUri = "http://127.0.0.1:" + port + "/";
            Server = new MobileServer.Server(Constants.RootUri, "Test School", TeacherCode);
            Server.Start();
        }

        public void Dispose()
        {
            Server.Stop();
        }
    }

    [CollectionDefinition("server")]
    public class ServerCollection : ICollectionFixture<ServerFixture>
    {
    }

    // Signs up and logs in fresh users, each client with its own local storage folder.
    public abstract class ServerTests : IDisposable
    {
        protected const string Device = "device-1";
        readonly string storage = Path.Combine(Path.GetTempPath(), "prideliomobile-" + Guid.NewGuid().ToString("N"));

        public void Dispose()
        {
            if (Directory.Exists(storage))
                Directory.Delete(storage, true);
        }

        protected static string NewLogin()
        {
            return Guid.NewGuid().ToString("N").Substring(0, 10) + "@school.test";
        }

        protected MobileClient Client()
        {
            return new MobileClient { localStorage = Path.Combine(storage, Guid.NewGuid().ToString("N")) };
        }

        protected MobileClient SignedIn(bool teacher, string name)
        {
            MobileClient client = Client();
            string login = NewLogin();
            JSONSimpleResponse signUp = teacher ? client.RegisterTeacher(name, login, "secret", ServerFixture.TeacherCode, Device)
                : client.RegisterStudent(name, login, "secret", Device);
            Assert.Equal(0, signUp.errorCode);
            Assert.Equal(0, client.Login(login, "secret", Device).errorCode);
            return client;
        }

        protected static JSONClass CreateClass(MobileClient teacher, string title)
        {
            int id = teacher.CreateClass(title, "about " + title, 0, 0).data.id;
            return teacher.ProfileClasses(teacher.userProfile.id).data.Find(c => c.id == id);
        }

        // The lesson upload runs on its own thread: wait for its answer.
        protected static JSONLesson UploadLesson(MobileClient teacher, int classId, string file, string title)
        {
            teacher.UploadClassLesson(file, Path.GetFileName(file), classId, title);
            JSONSimpleResponse sent = null;
            for (int i = 0; i < 100 && sent == null; i++)
            {
                System.Threading.Thread.Sleep(50);
                sent = teacher.GetLessonSendResponse();
            }
            Assert.Equal(0, sent.errorCode);
            return teacher.ClassLessonsTeacher(classId).data.Find(l => l.title == title);
        }

        // A gateway under the given address of the stand-in that answers every request 502 with no body.
        protected static HttpListener Gateway(string prefix)
        {
            HttpListener gateway = new HttpListener();
            gateway.Prefixes.Add(prefix);
            gateway.Start();
            new System.Threading.Thread(() =>
            {
                try
                {
                    while (true)
                    {
                        HttpListenerContext context = gateway.GetContext();
                        context.Response.StatusCode = 502;
                        context.Response.Close();
                    }
                }
                catch (Exception)
                {
                }
            }) { IsBackground = true }.Start();
            return gateway;
        }

        // A teacher's class with one lesson file, and a student who joined it by its code.
        protected void Classroom(out MobileClient teacher, out MobileClient student, out JSONClass cls, out JSONLesson lesson)
        {
            teacher = SignedIn(true, "Ms Teach");
            student = SignedIn(false, "Sam Student");
            cls = CreateClass(teacher, "French 1");
            Assert.Equal(0, student.ActivateClass(cls.activationCode).errorCode);
            Directory.CreateDirectory(storage);
            string file = Path.Combine(storage, "Unit3.txt");
            File.WriteAllText(file, "lesson text");
            lesson = UploadLesson(teacher, cls.id, file, "Unit 3");
        }
    }
}
