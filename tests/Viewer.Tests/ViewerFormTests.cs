using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Resources;
using System.Windows.Forms;
using Xunit;

namespace Viewer.Tests
{
    public class ViewerFormTests : IDisposable
    {
        private readonly string m_Dir = Path.Combine(Path.GetTempPath(), "viewer-" + Guid.NewGuid().ToString("N"));
        private readonly string m_Watched;
        private readonly ViewerForm m_Form;

        public ViewerFormTests()
        {
            m_Watched = Directory.CreateDirectory(Path.Combine(m_Dir, "exam")).FullName;
            File.WriteAllText(Path.Combine(m_Watched, "old.rsl"), "old");
            File.SetLastWriteTime(Path.Combine(m_Watched, "old.rsl"), new DateTime(2020, 1, 1));
            File.WriteAllText(Path.Combine(m_Watched, "new.rsl"), "new");
            File.WriteAllText(Path.Combine(m_Watched, "note.txt"), "not a result");
            m_Form = new ViewerForm(m_Watched);
        }

        public void Dispose()
        {
            m_Form.Dispose();
            // A folder event already on its way when the viewer closed still reloads the list.
            System.Threading.Thread.Sleep(200);
            Directory.Delete(m_Dir, true);
        }

        private T Find<T>(string name) where T : Control
        {
            return (T)m_Form.Controls.Find(name, true)[0];
        }

        private ListView Files
        {
            get { return Find<ListView>("listViewFiles"); }
        }

        private string[] Names()
        {
            return Files.Items.Cast<ListViewItem>().Select(i => i.Text).OrderBy(n => n).ToArray();
        }

        private static void WaitFor(Func<bool> done, int milliseconds = 5000)
        {
            Stopwatch watch = Stopwatch.StartNew();
            while (!done() && watch.ElapsedMilliseconds < milliseconds)
            {
                Application.DoEvents();
                System.Threading.Thread.Sleep(20);
            }
        }

        // Picks a folder in the folder dialog that Copy and Move open, as a user would in its tree.
        private static void ChooseFolderWhenAsked(string path)
        {
            Timer timer = new Timer { Interval = 200 };
            timer.Tick += delegate
            {
                Form dialog = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Visible && !(f is ViewerForm));
                if (dialog == null) return;
                timer.Dispose();
                TreeNodeCollection nodes = dialog.Controls.OfType<TreeView>().First().Nodes;
                TreeNode found = null;
                while (found == null && nodes != null)
                {
                    TreeNode next = null;
                    foreach (TreeNode node in nodes)
                    {
                        node.Expand();
                        string tag = node.Tag as string;
                        if (tag == path) found = node;
                        else if (tag != null && (tag == "MyComputer://" || path.StartsWith(tag.TrimEnd('/') + "/"))) next = node;
                    }
                    nodes = next == null ? null : next.Nodes;
                }
                found.TreeView.SelectedNode = found;
                dialog.AcceptButton.PerformClick();
            };
            timer.Start();
        }

        [Fact]
        public void ListsTheResultFilesNewerThanTheTimeStampOrAllOfThem()
        {
            m_Form.SetWatcherTimeStamp(new DateTime(2021, 1, 1).Ticks);
            m_Form.Show();

            Assert.Equal(new[] { "new.rsl" }, Names());
            Assert.Equal("1", Find<Label>("labelReceivedCount").Text);

            Find<RadioButton>("radioButtonAll").PerformClick();
            Assert.Equal(new[] { "new.rsl", "old.rsl" }, Names());
            Assert.Equal("2", Find<Label>("labelReceivedCount").Text);

            m_Form.SetWatcherTimeStamp(0);
            Assert.False(Find<RadioButton>("radioButtonCurrent").Enabled);
        }

        [Fact]
        public void ReloadsWhenAResultFileArrives()
        {
            m_Form.Show();
            File.WriteAllText(Path.Combine(m_Watched, "late.rsl"), "late");

            WaitFor(() => Names().Contains("late.rsl"));
            Assert.Equal(new[] { "late.rsl", "new.rsl", "old.rsl" }, Names());
        }

        [Fact]
        public void ViewStartsTheResultViewerWithTheQuotedPathOfEachSelectedFile()
        {
            string viewer = Path.Combine(m_Dir, "viewer.sh");
            string output = Path.Combine(m_Dir, "viewed.txt");
            File.WriteAllText(viewer, "#!/bin/sh\necho \"$1\" >> '" + output + "'\n");
            Process.Start("chmod", "+x " + viewer).WaitForExit();
            m_Form.SetResultViewerName(viewer);
            m_Form.Show();

            Files.Items.Cast<ListViewItem>().Single(i => i.Text == "new.rsl").Selected = true;
            Find<Button>("buttonView").PerformClick();

            WaitFor(() => File.Exists(output));
            Assert.Equal(Path.Combine(m_Watched, "new.rsl"), File.ReadAllText(output).Trim());
        }

        [Theory]
        [InlineData("buttonCopy", true)]
        [InlineData("buttonCut", false)]
        public void CopyAndMovePutTheSelectedFilesInTheChosenFolder(string button, bool sourceStays)
        {
            string target = Directory.CreateDirectory(Path.Combine(m_Dir, "target")).FullName;
            m_Form.Show();
            Files.Items.Cast<ListViewItem>().Single(i => i.Text == "new.rsl").Selected = true;

            ChooseFolderWhenAsked(target);
            Find<Button>(button).PerformClick();

            Assert.Equal("new", File.ReadAllText(Path.Combine(target, "new.rsl")));
            Assert.Equal(sourceStays, File.Exists(Path.Combine(m_Watched, "new.rsl")));
            WaitFor(() => Names().Contains("new.rsl") == sourceStays);
            Assert.Equal(sourceStays, Names().Contains("new.rsl"));
        }

        [Fact]
        public void AColumnClickSortsTheRowsByThatColumn()
        {
            File.WriteAllText(Path.Combine(m_Watched, "a.rsl"), "a");
            m_Form.Show();
            Find<RadioButton>("radioButtonAll").PerformClick();

            typeof(ListView).GetMethod("OnColumnClick", BindingFlags.NonPublic | BindingFlags.Instance)
                .Invoke(Files, new object[] { new ColumnClickEventArgs(0) });

            Assert.Equal(new[] { "a.rsl", "new.rsl", "old.rsl" }, Files.Items.Cast<ListViewItem>().Select(i => i.Text));
        }

        [Fact]
        public void AClosedViewerStopsWatchingItsFolder()
        {
            Exception raised = null;
            m_Form.ExamViewerException += e => raised = e;
            m_Form.Show();
            m_Form.Dispose();

            File.WriteAllText(Path.Combine(m_Watched, "late.rsl"), "late");
            WaitFor(() => raised != null, 1000);

            Assert.Null(raised);
        }

        [Fact]
        public void ErrorsGoToTheExceptionEvent()
        {
            Exception raised = null;
            m_Form.ExamViewerException += e => raised = e;

            // Before the form has loaded there is no watcher to point at the new folder.
            m_Form.SetWatcherPath(m_Dir);

            Assert.IsType<NullReferenceException>(raised);
        }
    }

    public class LocalizationTests : IDisposable
    {
        private readonly string m_Dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "loc-" + Guid.NewGuid().ToString("N"))).FullName;

        public void Dispose()
        {
            Directory.Delete(m_Dir, true);
        }

        [Fact]
        public void GivesTheCulturesTextOrTheDefaultWhereNoFileOrKeyHasIt()
        {
            using (ResourceWriter writer = new ResourceWriter(Path.Combine(m_Dir, "TutorLanguage.de.resources")))
            {
                writer.AddResource("TEXT_CLOSE", "Schließen");
            }
            StudentLocalization.Localization localization = new StudentLocalization.Localization();
            localization.Init("TutorLanguage", m_Dir);

            localization.Culture = "de-DE";
            Assert.Equal("Schließen", localization.GetString("TEXT_CLOSE", "Close"));
            Assert.Equal("Files", localization.GetString("EXAM_VIEWER_FILES", "Files"));

            localization.Culture = "fr-FR";
            Assert.Equal("Close", localization.GetString("TEXT_CLOSE", "Close"));
        }
    }
}
