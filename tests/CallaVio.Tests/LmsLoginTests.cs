using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Threading;
using System.Windows.Forms;
using Xunit;

namespace CallaVio.Tests
{
    // Mono's Windows Forms and drawing are not safe across threads, and MessageHandler is one for the
    // process: every test class here runs in this one collection, one test at a time.
    [Collection("Forms")]
    public class LmsLoginTests : IDisposable
    {
        private readonly List<string> m_Posted = new List<string>();
        private readonly LmsLogin m_Login = new LmsLogin();

        public LmsLoginTests()
        {
            MessageHandler.Instance.ErrorCodeReceived += Error;
            MessageHandler.Instance.MessageCodeReceived += Message;
        }

        public void Dispose()
        {
            MessageHandler.Instance.ErrorCodeReceived -= Error;
            MessageHandler.Instance.MessageCodeReceived -= Message;
            m_Login.Close();
        }

        private void Error(LmsDialogsErrorCodes.LmsDialogErrors code)
        {
            lock (m_Posted) m_Posted.Add(code.ToString());
        }

        private void Message(LmsDialogsMessageCodes.LmsDialogMessages code)
        {
            lock (m_Posted) m_Posted.Add(code.ToString());
        }

        private void Fill(string user, string password, string host)
        {
            m_Login.User = user;
            m_Login.Password = password;
            m_Login.LmsIp = host;
        }

        [Fact]
        public void TheLoginWindowShowsItsTextsAndOkSignsInOnAWorkerThread()
        {
            m_Login.Show();
            Assert.Equal("LMS Login", m_Login.Text);
            Assert.Equal("Username:*", m_Login.Controls["label3"].Text);
            Fill("ann", "secret", "localhost");

            ((Button)m_Login.Controls["btnOK"]).PerformClick();
            Stopwatch watch = Stopwatch.StartNew();
            while (m_Login.DialogResult != DialogResult.OK && watch.ElapsedMilliseconds < 10000)
            {
                Application.DoEvents();
            }

            // The LMS stand-in signs nobody in.
            Assert.Equal(new[] { "LmsInitFailed" }, m_Posted);
            Assert.False(m_Login.UserLoginOK);
        }

        [Fact]
        public void OkClosesTheModalWindowOnItsOwnThread()
        {
            Fill("ann", "secret", "localhost");
            int closedOn = 0;
            m_Login.FormClosing += (sender, e) => closedOn = Thread.CurrentThread.ManagedThreadId;
            m_Login.Shown += (sender, e) => ((Button)m_Login.Controls["btnOK"]).PerformClick();

            Assert.Equal(DialogResult.OK, m_Login.ShowDialog());
            Assert.Equal(Thread.CurrentThread.ManagedThreadId, closedOn);
        }

        [Fact]
        public void AutoLoginReportsARefusedSignIn()
        {
            Fill("ann", "secret", "localhost");

            Assert.False(m_Login.FireAutoLogin());
            Assert.Equal(new[] { "LmsInitFailed" }, m_Posted);
            Assert.Equal(DialogResult.OK, m_Login.DialogResult);
        }

        [Fact]
        public void ABadHostIsRefusedBeforeAnySignIn()
        {
            Fill("ann", "secret", "no host!");

            Assert.False(m_Login.FireAutoLogin());
            Assert.Equal(new[] { "InvalidHost" }, m_Posted);
            Assert.Null(m_Login.GetCourseInfo());
        }

        [Fact]
        public void AnEmptyFieldSendsNothing()
        {
            Fill("ann", "", "localhost");

            Assert.False(m_Login.FireAutoLogin());
            Assert.Empty(m_Posted);
            Assert.Null(m_Login.GetCourseInfo());
        }
    }
}
