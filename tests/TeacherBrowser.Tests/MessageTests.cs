using System.Collections;
using System.IO;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;
using System.Threading;
using System.Windows.Forms;
using Microsoft.Win32;
using NFrameList;
using NSessionInformation;
using WebBrowserInterface;
using Xunit;

namespace TeacherBrowser.Tests
{
    // How the browser reads the classroom's messages and keeps the frames it sends.
    public class MessageTests : BrowserTestBase
    {
        [Fact]
        public void ASettingRequestIsAnsweredWithTheSessionsSettings()
        {
            Start();

            Deliver("14 1 2 SETTINGREQUEST=1");

            Assert.Equal(new[] { "Message 14 to classroom 1, session 2: SETBLOCKPOPUP=0 | SETSHOWTOOLBAR=1 | ADDTOALLOWEDLIST=about:blank||" + SessionName }, Sent());
        }

        [Fact]
        public void AFollowingSessionAnswersASettingRequestWithItsFrames()
        {
            Start();
            Type("example.com");
            Click("ToolBarButtonsFollowButton");
            Sent();

            Deliver("14 1 2 SETTINGREQUEST=1");

            Assert.Equal(new[] { "Message 14 to classroom 1, session 2: SETBLOCKPOPUP=1 | SETSHOWTOOLBAR=0 | SETFOLLOWMODE=1 | CLEARFRAMES=1 | CREATEFRAME=_MyMainFrame_|http://example.com/|| | LOADFRAMES=1" }, Sent());
        }

        [Fact]
        public void ATextMessageIsSplitAtItsDelimitersWithItsScandicLettersRestored()
        {
            Start();
            Deliver("3 1 3 " + SessionName + "ä");
            CSessionInformation session = Session(SessionName + "ä");
            session.SetFollowPolicy(true);
            Sent();

            Deliver("14 1 3 SETBROWSERFOLLOWSTOP=" + SessionName + "&Sfa_|_SETTINGREQUEST=1");

            Assert.False(session.GetFollowPolicy());
            Assert.Equal(new[] { "Message 14 to classroom 1, session 3: SETBLOCKPOPUP=0 | SETSHOWTOOLBAR=1 | ADDTOALLOWEDLIST=about:blank||" + SessionName }, Sent());
        }

        [Fact]
        public void ASerialisedCommandListIsReadAsItIs()
        {
            Start();
            Sent();
            MemoryStream data = new MemoryStream();
            new BinaryFormatter().Serialize(data, new ArrayList { "SETTINGREQUEST=1" });

            Browser.ExtReceiveMessage(data.ToArray(), (int)data.Length, 14, 1, 2);

            Assert.Equal(new[] { "Message 14 to classroom 1, session 2: SETBLOCKPOPUP=0 | SETSHOWTOOLBAR=1 | ADDTOALLOWEDLIST=about:blank||" + SessionName }, Sent());
        }

        [Fact]
        public void ACommandListHoldingATypeThatTheClassroomDoesNotSendIsNotMade()
        {
            Start();
            Sent();
            MemoryStream data = new MemoryStream();
            new BinaryFormatter().Serialize(data, new ArrayList { new ForeignItem() });
            ForeignItem.Made = false;

            Browser.ExtReceiveMessage(data.ToArray(), (int)data.Length, 14, 1, 2);

            Assert.False(ForeignItem.Made);
            Assert.Empty(Sent());
        }

        [System.Serializable]
        public class ForeignItem : ISerializable
        {
            public static bool Made;

            public ForeignItem()
            {
            }

            protected ForeignItem(SerializationInfo info, StreamingContext context)
            {
                Made = true;
            }

            public void GetObjectData(SerializationInfo info, StreamingContext context)
            {
            }
        }

        [Fact]
        public void AFrameIsKeptByNameInItsPlaceAndTheListIsCompleteWhenAllAre()
        {
            CFrameList frames = new CFrameList();
            Assert.True(frames.HasAllFramesCompleted());

            frames.AddFrame("main", "http://a/", "", "", 1, true);
            frames.AddFrame("left", "http://a/left", "", "", 2, false);
            Assert.False(frames.HasAllFramesCompleted());

            frames.AddFrame("main", "http://b/", "", "", 1, true);
            frames.AddFrame("left", "http://b/left", "", "", 2, true);
            Assert.Equal(2, frames.Count());
            Assert.Equal("http://b/", frames.GetFrameURL(0));
            Assert.Equal("http://b/left", frames.GetFrameURL(1));
            Assert.True(frames.HasAllFramesCompleted());
        }

        [Fact]
        public void AFollowedLayoutIsSentOnceAllItsFramesHaveLoadedAndOnlyWhenItChanged()
        {
            CSessionInformation session = Start();
            Type("example.com");
            Click("ToolBarButtonsFollowButton");
            Sent();
            object top = session.GetBrowser().ActiveXInstance;
            object left = new object();

            session.BeforeNavigate2_EventHandler(left, new WebBrowserBeforeNavigate2EventArgs("http://example.com/left", "left"));
            session.DocumentComplete_EventHandler(top, new WebBrowserDocumentCompleteEventArgs("http://example.com/"));
            Assert.Empty(Sent());

            session.DocumentComplete_EventHandler(left, new WebBrowserDocumentCompleteEventArgs("http://example.com/moved"));
            Assert.Equal(new[] { "Message 14 to classroom 1, session 2: CLEARFRAMES=1 | CREATEFRAME=_MyMainFrame_|http://example.com/|| | CREATEFRAME=left|http://example.com/moved|| | LOADFRAMES=1 | SESSIONNUM=2" }, Sent());

            session.DocumentComplete_EventHandler(left, new WebBrowserDocumentCompleteEventArgs("http://example.com/moved"));
            Assert.Empty(Sent());

            Type("example.org");
            Assert.Equal(1, session.GetFrameList().Count());
        }

        [Fact]
        public void AFollowedPageThatOutlastsTheBrowseTimeoutIsStoppedAndItsFramesSentOnTheBrowsersThread()
        {
            const string Key = @"SOFTWARE\Pridelio\Shared Components\Browser Control";
            using (RegistryKey key = Registry.LocalMachine.CreateSubKey(Key))
                key.SetValue("BrowseTimeout", "100");
            CSessionInformation session;
            try
            {
                session = Start();
            }
            finally
            {
                using (RegistryKey key = Registry.LocalMachine.OpenSubKey(Key, true))
                    key.DeleteValue("BrowseTimeout");
            }
            Type("a.example");
            Click("ToolBarButtonsFollowButton");
            Sent();
            // Windows Forms' own check makes a control touched from the timeout's thread throw.
            Control.CheckForIllegalCrossThreadCalls = true;
            try
            {
                Type("b.example", false);
                // The page never finishes loading: the stand-in's load timer is stopped.
                ((System.Windows.Forms.Timer)typeof(WebBrowserInterfaceForm).GetField("m_LoadTimer", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).GetValue(session.GetBrowser())).Stop();
                Thread.Sleep(500);
                Pump();
            }
            finally
            {
                Control.CheckForIllegalCrossThreadCalls = false;
            }

            Assert.Equal(new[] { "Message 14 to classroom 1, session 2: CLEARFRAMES=1 | CREATEFRAME=_MyMainFrame_|http://b.example/|| | LOADFRAMES=1 | SESSIONNUM=2" }, Sent());
            Assert.Equal(WebBrowserReadyState.Interactive, session.GetBrowser().ReadyState);
        }
    }
}
