using System;
using System.Collections;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Microsoft.Win32;
using NSessionInformation;
using Pridelio.ExternalApplicationUtil;
using TeacherBrowser;
using Xunit;

namespace TeacherBrowser.Tests
{
    // The browser writes to Console.Out (through the connection stand-in), the registry and the Favorites
    // folder, so these tests run one at a time.
    [CollectionDefinition("TeacherBrowser", DisableParallelization = true)]
    public class TeacherBrowserCollection
    {
    }

    [Collection("TeacherBrowser")]
    public abstract class BrowserTestBase : IDisposable
    {
        private const string SessionSettingsKey = @"SOFTWARE\Pridelio\Shared Components\Browser Control\SessionSettings";
        private readonly TextWriter m_OldOut = Console.Out;
        protected readonly StringWriter Output = new StringWriter();
        protected readonly string SessionName = "Test" + Guid.NewGuid().ToString("N").Substring(0, 8);
        protected Form1 Browser;

        protected BrowserTestBase()
        {
            Console.SetOut(Output);
        }

        public void Dispose()
        {
            if (Browser != null && !Browser.IsDisposed)
                Browser.Close();
            Console.SetOut(m_OldOut);
            using (RegistryKey key = Registry.CurrentUser.OpenSubKey(SessionSettingsKey, true))
            {
                if (key != null)
                    foreach (string value in key.GetValueNames().Where(v => v.StartsWith(SessionName)))
                        key.DeleteValue(value);
            }
        }

        /// <summary>The folder that the browser keeps its favorites in.</summary>
        protected static string FavoritesFolder()
        {
            string favorites = Environment.GetFolderPath(Environment.SpecialFolder.Favorites);
            return favorites.Length > 0 ? favorites : Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "Favorites");
        }

        /// <summary>Opens the browser as Main does; the connection then opens session 2 of classroom 1.</summary>
        protected CSessionInformation Start()
        {
            Browser = new Form1();
            Browser.Show();
            Pump();
            Deliver("3 1 2 " + SessionName);
            return Session(SessionName);
        }

        protected void Deliver(string line)
        {
            Assert.True(Field<ExternalAppUtilConnection>("cmcConnection").Deliver(line));
            Pump();
        }

        protected CSessionInformation Session(string name)
        {
            return Field<ArrayList>("sessionList").Cast<CSessionInformation>().Single(s => s.GetSessionName() == name);
        }

        protected T Field<T>(string name)
        {
            return (T)typeof(Form1).GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(Browser);
        }

        /// <summary>The lines written since the last call.</summary>
        protected string[] Sent()
        {
            string[] lines = Output.ToString().Split(new[] { Environment.NewLine }, StringSplitOptions.RemoveEmptyEntries);
            Output.GetStringBuilder().Clear();
            return lines;
        }

        /// <summary>Lets the pages that the browsers are opening load.</summary>
        protected static void Pump()
        {
            for (int i = 0; i < 10; i++)
            {
                Application.DoEvents();
                Thread.Sleep(5);
            }
        }

        protected void Click(string toolBarButton)
        {
            typeof(ToolBar).GetMethod("OnButtonClick", BindingFlags.NonPublic | BindingFlags.Instance)
                .Invoke(Field<ToolBar>("ToolBarButtons"), new object[] { new ToolBarButtonClickEventArgs(Field<ToolBarButton>(toolBarButton)) });
        }

        /// <summary>Types the address and presses Enter; the page loads unless told not to.</summary>
        protected void Type(string address, bool load = true)
        {
            ComboBox box = Field<ComboBox>("comboBoxAddress");
            box.Text = address;
            typeof(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(box, new object[] { new KeyPressEventArgs('\r') });
            if (load)
                Pump();
        }

        /// <summary>Acts on the dialog of type T once it shows, from inside its modal loop.</summary>
        protected static void OnDialog<T>(Action<T> act) where T : Form
        {
            System.Windows.Forms.Timer timer = new System.Windows.Forms.Timer();
            timer.Interval = 20;
            timer.Tick += delegate
            {
                T dialog = Application.OpenForms.OfType<T>().FirstOrDefault(f => f.Visible);
                if (dialog != null)
                {
                    timer.Dispose();
                    act(dialog);
                }
            };
            timer.Start();
        }

        protected static T Private<T>(object owner, string name)
        {
            return (T)owner.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(owner);
        }
    }
}
