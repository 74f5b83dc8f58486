using System;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Xunit;

namespace CallaVio.Tests
{
    [Collection("Forms")]
    public class FooBarTests
    {
        private static void Click(Control control)
        {
            typeof(Control).GetMethod("OnClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(control, new object[] { EventArgs.Empty });
        }

        [Fact]
        public void StacksItsButtonsAndSelectsTheClickedOne()
        {
            FooBar bar = new FooBar();
            FooBarButton[] buttons = { new FooBarButton(), new FooBarButton(), new FooBarButton() };
            foreach (FooBarButton b in buttons) bar.AddButton(b);
            object clicked = null;
            bar.FooBarClick += (sender, e) => clicked = sender;

            Click(buttons[1]);

            Assert.Equal(new[] { 0, 72, 144 }, Array.ConvertAll(buttons, b => b.Top));
            Assert.Equal(2, buttons[2].Index);
            Assert.Same(buttons[1], bar.GetSelectedButton());
            Assert.Same(buttons[1], clicked);
            Assert.Equal(new[] { false, true, false }, Array.ConvertAll(buttons, b => b.Selected));
            bar.FixClientSize();
            Assert.Equal(new Size(84 + 4, 216 + 4), bar.ClientSize);

            // A click on the bar itself deselects every button but keeps the last selection.
            Click(bar);
            Assert.False(buttons[1].Selected);
            Assert.Same(buttons[1], bar.GetSelectedButton());

            bar.Clean();
            Assert.Equal(0, bar.GetButtonsCount());
        }

        [Fact]
        public void HoverLinesShowOnlyOnAnUnselectedButton()
        {
            FooBarButton button = new FooBarButton { Text = "Files" };
            Control label = button.Controls.Find("lbImage", true)[0];
            Control line = button.Controls.Find("pnlLightLine", true)[0];
            MethodInfo enter = typeof(Control).GetMethod("OnMouseEnter", BindingFlags.NonPublic | BindingFlags.Instance);

            enter.Invoke(label, new object[] { EventArgs.Empty });
            Assert.True(line.Visible);

            button.Toggle(true);
            Assert.False(line.Visible);
            enter.Invoke(label, new object[] { EventArgs.Empty });
            Assert.False(line.Visible);
            Assert.Equal("Files", label.Text);
        }
    }

    [Collection("Forms")]
    public class FileInfoManagerTests
    {
        [Fact]
        public void GivesEachFileTypeOneIconAfterThePresetImages()
        {
            ImageList small = new ImageList(), large = new ImageList();
            foreach (ImageList list in new[] { small, large })
            {
                list.Images.Add(new Bitmap(16, 16));
                list.Images.Add(new Bitmap(16, 16));
            }
            FileInfoManager info = new FileInfoManager(small, large);

            Assert.Equal(2, info.getSmallIconIndByFileName("/data/a.txt"));
            Assert.Equal(3, info.getSmallIconIndByFileName("/data/b.mp3"));
            Assert.Equal(2, info.getSmallIconIndByFileName("/data/c.TXT"));
            Assert.Equal(4, small.Images.Count);
            Assert.Equal(2, info.getLargeIconIndByFileName("/data/b.mp3"));
            Assert.Equal("MP3 File", info.getFileTypeDescription(1, true));
            Assert.Equal("MP3 File", info.getFileTypeDescription(0, false));
            Assert.Equal("PDF File", info.getFileTypeDescription("notes.pdf"));
        }

        [Theory]
        [InlineData(0, "        1 KB")]
        [InlineData(2047, "        1 KB")]
        [InlineData(5000, "        4 KB")]
        [InlineData(1024L * 1024 * 1024 * 1024 * 10, "10737418240 KB")]
        public void ShowsSizesInWholeKilobytesPaddedToTwelve(long bytes, string shown)
        {
            Assert.Equal(shown, new FileInfoManager(new ImageList(), new ImageList()).getFixedFileSize(bytes));
        }

        [Theory]
        [InlineData(0, ".exe", true)]
        [InlineData(1, ".HTML", true)]
        [InlineData(1, ".mp3", false)]
        [InlineData(2, ".mp3", true)]
        [InlineData(2, ".html", false)]
        [InlineData(3, ".mp3", false)]
        public void FiltersByExtension(int filter, string extension, bool shown)
        {
            Assert.Equal(shown, new FileInfoManager(new ImageList(), new ImageList()).isFilteredFile(filter, extension));
        }
    }

    [Collection("Forms")]
    public class LocalizerTests
    {
        [Fact]
        public void ReadsTheTextsFromTheResourceFolderUnderTheCurrentOne()
        {
            Directory.CreateDirectory("lang");
            File.Copy("resources.resources", Path.Combine("lang", "resources.resources"), true);
            try
            {
                Localizer.Instance.setResourcePath("lang");
                Assert.True(Localizer.Instance.setLocalCulture(null));
            }
            finally
            {
                Localizer.Instance.setResourcePath("");
                Localizer.Instance.setLocalCulture(null);
                Directory.Delete("lang", true);
            }
        }
    }

    [Collection("Forms")]
    public class WorkerAndImageTests
    {
        private class Receiver : Form
        {
            public object Result;
            public int Thread;

            public void Completed(object result)
            {
                Result = result;
                Thread = System.Threading.Thread.CurrentThread.ManagedThreadId;
            }
        }

        [Fact]
        public void BackgroundWorkerRunsTheWorkAwayAndHandsTheResultToTheControlsThread()
        {
            using (Receiver receiver = new Receiver())
            {
                Assert.NotEqual(IntPtr.Zero, receiver.Handle);
                BackgroundWorker worker = new BackgroundWorker();
                worker.DoWork += argument => (int)argument * 2 + Thread.CurrentThread.ManagedThreadId * 1000;
                worker.WorkCompleted += receiver.Completed;

                worker.Run(21);
                DateTime end = DateTime.Now.AddSeconds(10);
                while (receiver.Result == null && DateTime.Now < end) Application.DoEvents();

                int result = (int)receiver.Result;
                Assert.Equal(42, result % 1000);
                Assert.NotEqual(Thread.CurrentThread.ManagedThreadId, result / 1000);
                Assert.Equal(Thread.CurrentThread.ManagedThreadId, receiver.Thread);
            }
        }

        [Fact]
        public void MakesAColourOfAnImageListPictureTransparent()
        {
            Bitmap picture = new Bitmap(4, 4);
            using (Graphics g = Graphics.FromImage(picture)) g.Clear(Color.Magenta);
            picture.SetPixel(0, 0, Color.Blue);
            ImageList list = new ImageList { ColorDepth = ColorDepth.Depth32Bit, ImageSize = new Size(4, 4) };
            list.Images.Add(picture);

            ImageUtills.MakeImageListImgTranparent(list, Color.Magenta, 0);

            Bitmap result = (Bitmap)list.Images[0];
            Assert.Equal(0, result.GetPixel(1, 1).A);
            Assert.Equal(255, result.GetPixel(0, 0).A);
        }
    }
}
