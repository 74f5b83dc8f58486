using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using NSessionInformation;
using Xunit;

namespace TeacherBrowser.Tests
{
    // The jobs of the teacher's browser, from its start with the classroom connection stand-in.
    public class JobTests : BrowserTestBase
    {
        private const string ToSession2 = "Message 14 to classroom 1, session 2: ";

        [Fact]
        public void SessionsFromTheClassroomGetTabsInOrderAndGoHome()
        {
            Start();

            TabPage tab = Field<TabControl>("tabControlSessions").TabPages.Cast<TabPage>().Single();
            Assert.Equal(SessionName, tab.Text);
            Assert.Equal(2, tab.Tag);
            Assert.Equal("about:blank", Field<ComboBox>("comboBoxAddress").Text);

            Deliver("3 1 1 ALL");
            TabControl tabs = Field<TabControl>("tabControlSessions");
            Assert.Equal(new[] { "ALL", SessionName }, tabs.TabPages.Cast<TabPage>().Select(t => t.Text));
            Assert.Equal(Field<string>("activeSessionName"), tabs.SelectedTab.Text);
        }

        [Fact]
        public void TypingAnAddressOpensIt()
        {
            CSessionInformation session = Start();

            Type("example.com");

            Assert.Equal("http://example.com/", session.GetCurrentURL());
            Assert.Equal("http://example.com/", Browser.Text);
            Assert.Equal("http://example.com/", session.GetFrameList().GetFrameURL(0));
            Assert.True(Field<ToolBarButton>("ToolBarButtonsBackButton").Enabled);
        }

        [Fact]
        public void BackAndForwardWalkTheHistory()
        {
            CSessionInformation session = Start();
            Type("a.example");
            Type("b.example");

            Click("ToolBarButtonsBackButton");
            Pump();
            Assert.Equal("http://a.example/", session.GetCurrentURL());
            Assert.True(Field<ToolBarButton>("ToolBarButtonsForwardButton").Enabled);

            Click("ToolBarButtonsForwardButton");
            Pump();
            Assert.Equal("http://b.example/", session.GetCurrentURL());
            Assert.False(Field<ToolBarButton>("ToolBarButtonsForwardButton").Enabled);
        }

        [Fact]
        public void StopRefreshAndHome()
        {
            CSessionInformation session = Start();
            Type("a.example");
            Type("b.example", false);
            Assert.True(Field<ToolBarButton>("ToolBarButtonsStopButton").Enabled);

            Click("ToolBarButtonsStopButton");
            Pump();
            Assert.False(Field<ToolBarButton>("ToolBarButtonsStopButton").Enabled);
            Assert.False(session.GetFrameList().GetFrameCompletedStatus(0));
            Assert.Equal("http://a.example/", session.GetBrowser().DocumentTitle);

            Type("c.example");
            Click("ToolBarButtonsRefreshButton");
            Assert.True(Field<ToolBarButton>("ToolBarButtonsStopButton").Enabled);
            Pump();
            Assert.False(Field<ToolBarButton>("ToolBarButtonsStopButton").Enabled);
            Assert.Equal("http://c.example/", session.GetCurrentURL());

            Click("ToolBarButtonsHomeButton");
            Pump();
            Assert.Equal("about:blank", session.GetCurrentURL());
        }

        [Fact]
        public void SendPushesTheFramesToTheSession()
        {
            Start();
            Type("example.com");
            Sent();

            Click("ToolBarButtonsSendButton");

            Assert.Equal(new[] { ToSession2 + "CLEARFRAMES=1 | CREATEFRAME=_MyMainFrame_|http://example.com/|| | LOADFRAMES=1 | SESSIONNUM=2" }, Sent());
        }

        [Fact]
        public void FollowMakesTheStudentsFollowUntilReleased()
        {
            Start();
            Type("example.com");
            Sent();

            Click("ToolBarButtonsFollowButton");
            Assert.Equal(new[]
            {
                ToSession2 + "SETBLOCKPOPUP=1 | SETSHOWTOOLBAR=0 | SESSIONNUM=2",
                ToSession2 + "SETFOLLOWMODE=1 | SESSIONNUM=2",
                ToSession2 + "CLEARFRAMES=1 | CREATEFRAME=_MyMainFrame_|http://example.com/|| | LOADFRAMES=1 | SESSIONNUM=2"
            }, Sent());
            Assert.True(Field<ToolBarButton>("ToolBarButtonsFollowButton").Pushed);
            Assert.False(Field<ToolBarButton>("ToolBarButtonsSettingsButton").Enabled);

            Type("example.org");
            Assert.Equal(new[] { ToSession2 + "CLEARFRAMES=1 | CREATEFRAME=_MyMainFrame_|http://example.org/|| | LOADFRAMES=1 | SESSIONNUM=2" }, Sent());

            Click("ToolBarButtonsFollowButton");
            Assert.Equal(new[]
            {
                ToSession2 + "SETBLOCKPOPUP=0 | SETSHOWTOOLBAR=1 | SESSIONNUM=2",
                ToSession2 + "SETFOLLOWMODE=0 | SESSIONNUM=2",
                ToSession2 + "LOADFRAMES=1 | SESSIONNUM=2"
            }, Sent());
            Assert.False(Field<ToolBarButton>("ToolBarButtonsFollowButton").Pushed);
        }

        [Fact]
        public void SettingsAreSavedForTheSessionAndSent()
        {
            CSessionInformation session = Start();
            Sent();
            OnDialog<FormSettings>(dialog =>
            {
                dialog.checkBoxPopUp.Checked = true;
                dialog.checkBoxToolbar.Checked = false;
                dialog.checkBoxSuppressError.Checked = false;
                dialog.buttonSave.PerformClick();
            });

            Click("ToolBarButtonsSettingsButton");

            Assert.Equal(new[] { ToSession2 + "SETBLOCKPOPUP=1 | SETSHOWTOOLBAR=0 | SESSIONNUM=2" }, Sent());
            Assert.False(session.GetBrowser().ScriptErrorsSuppressed);
            CSessionInformation again = new CSessionInformation();
            again.InitialiseSession(1, 5, SessionName);
            Assert.True(again.GetDenyPopUpWindow());
            Assert.False(again.GetShowToolBar());
            Assert.False(again.GetSuppressJavaScriptErrors());
            again.Dispose();
        }

        [Fact]
        public void FavoritesAreAddedFiledInNewFoldersAndRemoved()
        {
            string favorites = FavoritesFolder();
            string folder = SessionName + "Folder";
            Start();
            Type("example.com");
            MenuItem menu = Field<MenuItem>("MainMenuItemFavorites");
            try
            {
                Assert.Equal("http://example.com/", AddFavorite());

                OnDialog<FavoriteForm>(dialog =>
                {
                    Select(dialog, "Favorites");
                    OnDialog<FormCreateFolder>(create =>
                    {
                        Private<TextBox>(create, "textBoxFolder").Text = folder;
                        create.buttonCreateFolder.PerformClick();
                    });
                    dialog.buttonNewFolder.PerformClick();
                    Select(dialog, SessionName);
                    dialog.buttonRemoveFavorite.PerformClick();
                    dialog.buttonClose.PerformClick();
                });
                menu.MenuItems[0].PerformClick();
                Assert.True(Directory.Exists(Path.Combine(favorites, folder)));
                Assert.Contains(menu.MenuItems.Cast<MenuItem>(), m => m.Text == folder);
                Assert.DoesNotContain(menu.MenuItems.Cast<MenuItem>(), m => m.Text == SessionName);
                Assert.False(File.Exists(Path.Combine(favorites, SessionName + ".url")));
            }
            finally
            {
                File.Delete(Path.Combine(favorites, SessionName + ".url"));
                if (Directory.Exists(Path.Combine(favorites, folder)))
                    Directory.Delete(Path.Combine(favorites, folder));
            }
        }

        [Fact]
        public void TheFrontSessionsPageStaysInTheAddressBarAndInANewFavoriteAfterSettings()
        {
            Start();
            Deliver("3 1 3 " + SessionName + "b");
            Type("example.com");
            OnDialog<FormSettings>(dialog => dialog.buttonSave.PerformClick());
            Click("ToolBarButtonsSettingsButton");
            Pump();
            try
            {
                Assert.Equal("http://example.com/", AddFavorite());
                Pump();
                Assert.Equal("http://example.com/", Field<ComboBox>("comboBoxAddress").Text);
            }
            finally
            {
                File.Delete(Path.Combine(FavoritesFolder(), SessionName + ".url"));
            }
        }

        [Fact]
        public void DeletedSessionsLoseTheirTabsAndTheLastClosesTheBrowser()
        {
            Start();
            Deliver("3 1 3 " + SessionName + "b");

            Deliver("1 1 3");
            Assert.Equal(new[] { SessionName }, Field<TabControl>("tabControlSessions").TabPages.Cast<TabPage>().Select(t => t.Text));

            Deliver("1 1 2");
            Assert.True(Browser.IsDisposed);
            Assert.Equal("Message 15: the browser leaves the classroom", Sent().Last());
        }

        [Fact]
        public void ClosingResetsTheStudentsBrowsers()
        {
            Start();
            Click("ToolBarButtonsFollowButton");
            Sent();

            Browser.Close();

            Assert.Equal(new[]
            {
                ToSession2 + "SETBLOCKPOPUP=0 | SETSHOWTOOLBAR=1 | SESSIONNUM=2",
                ToSession2 + "SETFOLLOWMODE=0 | SESSIONNUM=2",
                "Message 15: the browser leaves the classroom"
            }, Sent());
        }

        /// <summary>Adds the page as a favorite named for the session in the Favorites dialog; gives the address that
        /// the Favorites menu reads back from it.</summary>
        private object AddFavorite()
        {
            MenuItem menu = Field<MenuItem>("MainMenuItemFavorites");
            OnDialog<FavoriteForm>(dialog =>
            {
                Select(dialog, "Favorites");
                dialog.textBoxBookMarkName.Text = SessionName;
                dialog.buttonAddFavorite.PerformClick();
            });
            menu.MenuItems[0].PerformClick();
            return menu.MenuItems.Cast<MenuItem>().Single(m => m.Text == SessionName).Tag;
        }

        private static void Select(FavoriteForm dialog, string node)
        {
            TreeView tree = Private<TreeView>(dialog, "treeViewFavorite");
            TreeNode root = tree.Nodes[0];
            tree.SelectedNode = root.Text == node ? root : root.Nodes.Cast<TreeNode>().Single(n => n.Text == node);
        }
    }
}
