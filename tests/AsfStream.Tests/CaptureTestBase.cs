using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using Xunit;

namespace AsfStream.Tests
{
    // The dialog reads and writes .\streamsetting.xml in the current folder and the stand-in reads its
    // device switch from the environment, so these tests run one at a time.
    [CollectionDefinition("Capture", DisableParallelization = true)]
    public class CaptureCollection
    {
    }

    [Collection("Capture")]
    public abstract class CaptureTestBase : IDisposable
    {
        public const string NoDevicesVariable = "DSHOWNET_CAPTURE_DEVICES";
        private readonly string m_OldDir = Environment.CurrentDirectory;
        protected readonly string m_Dir = Path.Combine(Path.GetTempPath(), "asfstream-" + Guid.NewGuid().ToString("N"));
        private readonly List<IDisposable> m_Disposables = new List<IDisposable>();

        protected CaptureTestBase()
        {
            Directory.CreateDirectory(m_Dir);
            Environment.CurrentDirectory = m_Dir;
            Environment.SetEnvironmentVariable(NoDevicesVariable, null);
        }

        public void Dispose()
        {
            m_Disposables.Reverse();
            m_Disposables.ForEach(d => d.Dispose());
            Environment.SetEnvironmentVariable(NoDevicesVariable, null);
            Environment.CurrentDirectory = m_OldDir;
            Directory.Delete(m_Dir, true);
        }

        protected T Keep<T>(T disposable) where T : IDisposable
        {
            m_Disposables.Add(disposable);
            return disposable;
        }

        /// <summary>Opens the dialog as the tester's Main does; its streamer is disposed after the test.</summary>
        protected StreamSettingsForm OpenDialog()
        {
            StreamSettingsForm form = new StreamSettingsForm();
            m_Disposables.Add(new Disposer(() =>
            {
                Streamer streamer = StreamerOf(form);
                form.Dispose();
                if (streamer != null)
                    streamer.Dispose();
            }));
            form.Show();
            Application.DoEvents();
            return form;
        }

        protected static Streamer StreamerOf(StreamSettingsForm form)
        {
            StreamerContainer container = (StreamerContainer)typeof(StreamSettingsForm)
                .GetField("streamerContainer", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
            return container == null ? null : container.Streamer;
        }

        protected static T Find<T>(Form form, string name) where T : Control
        {
            return (T)form.Controls.Find(name, true)[0];
        }

        protected static void Click(Form form, string button)
        {
            Find<Button>(form, button).PerformClick();
            Application.DoEvents();
        }

        /// <summary>Checks a row of a checked list the way a click does.</summary>
        protected static void Choose(Form form, string list, int row)
        {
            CheckedListBox box = Find<CheckedListBox>(form, list);
            box.SetItemChecked(row, true);
            box.SelectedIndex = row;
            Application.DoEvents();
        }

        protected static string[] Rows(Form form, string list)
        {
            ListBox box = Find<ListBox>(form, list);
            string[] rows = new string[box.Items.Count];
            box.Items.CopyTo(rows, 0);
            return rows;
        }

        protected static int[] Checked(Form form, string list)
        {
            CheckedListBox box = Find<CheckedListBox>(form, list);
            int[] rows = new int[box.CheckedIndices.Count];
            box.CheckedIndices.CopyTo(rows, 0);
            return rows;
        }

        private class Disposer : IDisposable
        {
            private readonly Action m_Action;

            public Disposer(Action action)
            {
                m_Action = action;
            }

            public void Dispose()
            {
                m_Action();
            }
        }
    }
}
