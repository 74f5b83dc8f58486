/*
 * Hosts an HTML report engine in a WebBrowser control and connects it to .NET. The page that
 * StartEngine loads calls into JavaScriptObject through ObjectForScripting, and its JSEngineReady
 * call raises an event that sets the form's ready flag. Only after that can LoadScores and
 * LoadReport pass strings into the page's convertData and startApp functions. The page also calls
 * back into JavaScriptObject to get product details and to save reports through a file dialog.
 */
using System;
using System.Windows.Forms;
using System.IO;
using Microsoft.Win32;
using System.Security.Permissions;
using System.Runtime.InteropServices;

namespace ReportEngine
{
    #region Report Form Class
    public class ReportForm : System.Windows.Forms.Form
    {
        private System.ComponentModel.IContainer components;

        private bool engineReady;
        /// <summary>
        /// Lock object for engineReady, because the flag is set from the script callback and read
        /// by callers that may be on other threads.
        /// </summary>
        private string syncObj = "ReportEngine.ReportForm.syncObj_" + DateTime.Now.Ticks.ToString();

        private JavaScriptObject jsObject;

        public ReportForm(string productName, string productVersion)
        {
            //
            // The InitializeComponent() call is required for Windows Forms designer support.
            //
            InitializeComponent();

            jsObject = new JavaScriptObject(productName, productVersion);
            jsObject.eventEngineReady +=new JavaScriptObject.EngineReady(jsObject_eventEngineReady);

            // This is set in the constructor, before StartEngine navigates, so the page can reach
            // JavaScriptObject methods such as JSEngineReady.
            webBrowser.ObjectForScripting = jsObject;
        }

        public bool IsEngineReady
        {
            get
            {
                return this.EngineReady;
            }
        }

        private bool EngineReady
        {
            get
            {
                lock (this.syncObj)
                {
                    return this.engineReady;
                }
            }
            set
            {
                lock (this.syncObj)
                {
                    this.engineReady = value;
                }
            }
        }

        /// <summary>
        /// Write-only and forwarded to JavaScriptObject, where an empty string makes the save
        /// dialogs start in the user's Personal folder.
        /// </summary>
        public string DefaultSaveDirectory
        {
            set
            {
                this.jsObject.DefaultSaveDirectory = value;
            }
        }

        public void StartEngine()
        {
            // Expects index.html inside a ReportEngine folder beside the executable.
            Uri uri = new Uri(Path.GetDirectoryName(Application.ExecutablePath) + "\\ReportEngine\\index.html");
            this.webBrowser.Navigate(uri.ToString());
        }

        public void LoadScores(string jsonExerciseScores, string jsonArrayStudentScores)
        {
            // A call from another thread is re-queued on the control's thread with BeginInvoke and
            // returns at once. The not-ready exception below is then thrown on the UI thread, not
            // to this caller.
            if (this.webBrowser.InvokeRequired)
            {
                this.webBrowser.BeginInvoke(new Action<string, string>(this.LoadScores), new object[] { jsonExerciseScores, jsonArrayStudentScores });
                return;
            }

            if (!this.EngineReady) throw new Exception("Report Engine is not ready!");

            // convertData has to be defined by the loaded page, and it receives both JSON strings
            // unchanged.
            this.webBrowser.Document.InvokeScript("convertData", new object[] { jsonExerciseScores, jsonArrayStudentScores });
        }

        public void LoadReport(string report)
        {
            if (this.webBrowser.InvokeRequired)
            {
                this.webBrowser.BeginInvoke(new Action<string>(this.LoadReport), new object[] { report });
                return;
            }

            if (!this.EngineReady) throw new Exception("Report Engine is not ready!");

            // Uses the same marshalling and ready check as LoadScores, and startApp receives the
            // report string.
            this.webBrowser.Document.InvokeScript("startApp", new object[] { report });
        }

        private void jsObject_eventEngineReady()
        {
            this.EngineReady = true;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required designer variable.
        /// </summary>

        private WebBrowser webBrowser;

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.webBrowser = new System.Windows.Forms.WebBrowser();
            this.SuspendLayout();
            // 
            // webBrowser
            // 
            this.webBrowser.Dock = System.Windows.Forms.DockStyle.Fill;
            this.webBrowser.Location = new System.Drawing.Point(0, 0);
            this.webBrowser.MinimumSize = new System.Drawing.Size(20, 20);
            this.webBrowser.Name = "webBrowser";
            this.webBrowser.Size = new System.Drawing.Size(566, 377);
            this.webBrowser.TabIndex = 0;
            // 
            // ReportForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.ClientSize = new System.Drawing.Size(566, 377);
            this.Controls.Add(this.webBrowser);
            this.Name = "ReportForm";
            this.Text = "Content Exercise Report";
            this.ResumeLayout(false);

        }
        #endregion
    }

    #endregion

    #region JavaScriptObject Class
    /// <summary>
    /// ComVisible so the WebBrowser's script can call the public methods through window.external.
    /// </summary>
    [ComVisible(true)]
    public class JavaScriptObject
    {
        public delegate void EngineReady();

        public event EngineReady eventEngineReady;

        private string ProductName;
        private string ProductVersion;
        public string DefaultSaveDirectory;

        public JavaScriptObject(string productName, string productVersion)
        {
            this.ProductName = productName;
            this.ProductVersion = productVersion;
        }

        public string GetProductName()
        {
            return this.ProductName;
        }

        public string GetProductVersion()
        {
            return this.ProductVersion;
        }

        public void SaveAsExerciseReport(string data)
        {
            SaveFileDialog sfd = new SaveFileDialog();
            
            // A non-empty DefaultSaveDirectory becomes the dialog's starting folder, and an empty
            // string falls back to the Personal folder.
            if (this.DefaultSaveDirectory != "")
            {
                sfd.InitialDirectory = this.DefaultSaveDirectory;
            }
            else
            {
                sfd.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
            }
            sfd.FileName = "ExerciseReport" + GetTimeStamp() + ".json";
            sfd.AddExtension = true;
            sfd.DefaultExt = ".json";
            sfd.Filter = "Content Exercise Report JSON|*.JSON";

            // Nothing is written if the user cancels, and the chosen file is overwritten with data
            // as given.
            if (sfd.ShowDialog() == DialogResult.OK)
            {
                File.WriteAllText(sfd.FileName, data);
            }
            
        }

        public void SaveAsCSVExerciseReport(string data)
        {
            SaveFileDialog sfd = new SaveFileDialog();

            if (this.DefaultSaveDirectory != "")
            {
                sfd.InitialDirectory = this.DefaultSaveDirectory;
            }
            else
            {
                sfd.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
            }
            
            sfd.FileName = "ExerciseReport" + GetTimeStamp() +".CSV";
            sfd.AddExtension = true;
            sfd.DefaultExt = ".CSV";
            sfd.Filter = "Content Exercise Report Export CSV|*.CSV";

            if (sfd.ShowDialog() == DialogResult.OK)
            {
                File.WriteAllText(sfd.FileName, data);
            }

        }

        /// <summary>
        /// Builds a file-name suffix from the current local time in the current culture's format.
        /// Date and time separators become '-' and spaces become '_', so characters such as '/' and
        /// ':' do not end up in the file name.
        /// </summary>
        private string GetTimeStamp()
        {
            return DateTime.Now.ToString().Replace(System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.DateSeparator, "-").Replace(System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.TimeSeparator, "-").Replace(" ", "_");
        }

        public void JSEngineReady()
        {
            // The page's script calls this once it has loaded, and it raises eventEngineReady,
            // which ReportForm subscribes to in its constructor.
            this.eventEngineReady.Invoke();
        }
    }
    #endregion
}
