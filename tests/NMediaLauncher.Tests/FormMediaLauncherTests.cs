using System;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using Xunit;

namespace NMediaLauncher.Tests
{
    public class FormMediaLauncherTests : IDisposable
    {
        private readonly FormMediaLauncher m_Form = new FormMediaLauncher();
        private string[] m_Selection;
        private string[] m_Preview;

        public FormMediaLauncherTests()
        {
            m_Form.ReturnMediaSelection += (a, b, c) => m_Selection = new[] { a, b, c };
            m_Form.ReturnPreviewSelection += (a, b, c) => m_Preview = new[] { a, b, c };
        }

        public void Dispose()
        {
            m_Form.Dispose();
        }

        private Control Find(string name)
        {
            return m_Form.Controls.Find(name, true)[0];
        }

        private static void Raise(Control control, string method, EventArgs e)
        {
            typeof(Control).GetMethod(method, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(control, new object[] { e });
        }

        private void Click(string name)
        {
            Raise(Find(name), "OnClick", EventArgs.Empty);
        }

        // What the menus set when a media is chosen; the code that reads the media list is not here.
        private void Choose(string executable, string commandLine, string arguments)
        {
            BindingFlags flags = BindingFlags.NonPublic | BindingFlags.Instance;
            typeof(FormMediaLauncher).GetField("iMediaExecutable", flags).SetValue(m_Form, executable);
            typeof(FormMediaLauncher).GetField("iCommandline", flags).SetValue(m_Form, commandLine);
            typeof(FormMediaLauncher).GetField("iCmdarguments", flags).SetValue(m_Form, arguments);
        }

        [Fact]
        public void StartsOnTheMainMenuWithItsPicturesAndTheFooterAtTheBottom()
        {
            m_Form.Show();
            Assert.True(Find("pictureBoxExit").Visible);
            Assert.False(Find("pictureBoxBack").Visible);
            Assert.NotNull(((PictureBox)Find("pictureBoxConfirm")).Image);
            Assert.NotNull(Find("panelHeader").BackgroundImage);
            Assert.Equal(m_Form.Height - Find("panelFooter").Height, Find("panelFooter").Top);
        }

        [Fact]
        public void ExitHandsBackNoSelectionAndCloses()
        {
            m_Form.Show();
            Click("pictureBoxExit");

            Assert.Equal(new string[] { null, null, null }, m_Selection);
            Assert.False(m_Form.Visible);
        }

        [Fact]
        public void ConfirmHandsBackTheChosenMediaAndCloses()
        {
            m_Form.Show();
            Choose("player.exe", "/play", "lesson1.mp3");
            Click("pictureBoxConfirm");

            Assert.Equal(new[] { "player.exe", "/play", "lesson1.mp3" }, m_Selection);
            Assert.False(m_Form.Visible);
        }

        [Fact]
        public void PreviewHandsOnTheChosenMediaAndStaysOpen()
        {
            m_Form.Show();
            Choose("player.exe", "/preview", "lesson1.mp3");
            Click("pictureBoxPreview");

            Assert.Equal(new[] { "player.exe", "/preview", "lesson1.mp3" }, m_Preview);
            Assert.Null(m_Selection);
            Assert.True(m_Form.Visible);
        }

        [Fact]
        public void BackReturnsToTheMainMenu()
        {
            Find("panelMainMenu").Visible = false;
            Find("pictureBoxConfirm").Visible = true;
            typeof(FormMediaLauncher).GetMethod("SetBackButton", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(m_Form, new object[] { true });
            m_Form.Show();

            Click("pictureBoxBack");

            Assert.True(Find("panelMainMenu").Visible);
            Assert.False(Find("panelActivityMenu").Visible);
            Assert.False(Find("pictureBoxConfirm").Visible);
            Assert.True(Find("pictureBoxExit").Visible);
            Assert.False(Find("pictureBoxBack").Visible);
        }

        [Fact]
        public void DraggingAFreeSurfaceMovesTheWindowByThePointersMoves()
        {
            m_Form.Show();
            m_Form.Location = new Point(50, 50);
            Control header = Find("panelHeader");

            Cursor.Position = new Point(100, 100);
            Raise(header, "OnMouseDown", new MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0));
            Cursor.Position = new Point(103, 98);
            Raise(header, "OnMouseMove", new MouseEventArgs(MouseButtons.Left, 0, 0, 0, 0));
            Raise(header, "OnMouseUp", new MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0));
            Cursor.Position = new Point(200, 200);
            Raise(header, "OnMouseMove", new MouseEventArgs(MouseButtons.None, 0, 0, 0, 0));

            Assert.Equal(new Point(53, 48), m_Form.Location);
        }

        [Fact]
        public void PaintingClipsTheWindowToRoundedCorners()
        {
            m_Form.Show();
            using (Graphics g = m_Form.CreateGraphics())
            {
                typeof(Control).GetMethod("OnPaint", BindingFlags.NonPublic | BindingFlags.Instance)
                    .Invoke(m_Form, new object[] { new PaintEventArgs(g, m_Form.ClientRectangle) });
            }

            Assert.False(m_Form.Region.IsVisible(0, 0));
            Assert.True(m_Form.Region.IsVisible(4, 4));
            Assert.True(m_Form.Region.IsVisible(m_Form.Width / 2, 0));
        }
    }
}
