/*
 * A Windows Forms window lists the *.rsl files in one folder, shows for each the later of its
 * creation and last-write times, and lets the user open, copy or move the selected files. On Load
 * it checks that the folder exists, fills the list and starts a FileSystemWatcher; its create,
 * change, delete and rename events rebuild the whole list on the UI thread. The caller supplies
 * the folder, a tick timestamp and the program that opens files through the public setters. A
 * nonzero timestamp lets the "current" view hide files neither created nor written after it.
 * Exceptions caught in the form's methods go to ExamViewerException subscribers rather than being
 * rethrown.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Diagnostics;
using System.Windows.Forms;
using System.IO;

namespace Viewer
{
	/// <summary>
	/// Shows the received exam result files of a watched folder.
	/// </summary>
	public class ViewerForm : System.Windows.Forms.Form
	{
		/// <summary>
		/// Receives the exceptions trapped by the form's catch blocks; with no subscriber,
		/// raise_ExamViewerException does nothing and the error is silently dropped.
		/// </summary>
		public event delegateExamViewerException ExamViewerException;
		/// <summary>
		/// These signatures match the watcher handlers, so OnFilesChanged and OnFilesRenamed can
		/// wrap themselves and re-run on the UI thread through Invoke.
		/// </summary>
		public delegate void OnFilesChangedDelegate(object source, FileSystemEventArgs e);
		public delegate void OnFilesRenamedDelegate(object source, RenamedEventArgs e);
		public delegate void delegateExamViewerException(Exception aExamViewerException);
		/// <summary>
		/// The message strings are static, so LoadTexts on any one instance changes the messages
		/// for every ViewerForm in the process.
		/// </summary>
		private static string UNABLE_TO_OPEN = "Unable to open result file: ";
		private static string NO_FILES_SELECTED = "No file(s) selected.";
		private static string VIEWER_NOTIFICATION = "Exam result viewer notification.";
		/// <summary>
		/// Serves both as the Directory.GetFiles search pattern and as the watcher Filter, so the
		/// listing and the refresh triggers cover the same files.
		/// </summary>
		private static string FILE_TYPE = "*.rsl";
		private static string FOLDER_EXISTS_FAILURE = "Viewer folder does not exist. Closing the result file viewer.";
		private static string VIEWER_ERROR = "Exam result viever error.";
		private static string VIEWER_DIRECTORY_ERROR = "Directory does not exist. Unable to load files";
		private static string DIALOG_COPY_SELECT_FOLDER = "Select folder where to copy file(s)";
		private static string DIALOG_CUT_SELECT_FOLDER = "Select folder where to move file(s).";
		/// <summary>
		/// The folder being listed; selected item texts are only file names and are joined to this
		/// path to get full paths.
		/// </summary>
		private string watcherPath;
		/// <summary>
		/// Created only in ViewerForm_Load when the folder exists, so it stays null until then and
		/// SetWatcherPath depends on Load having run.
		/// </summary>
		private FileSystemWatcher fileWatcher;
		private System.Windows.Forms.TabControl tabControl1;
		private System.Windows.Forms.Button buttonView;
		private System.Windows.Forms.Label labelRecivedText;
		private System.Windows.Forms.Label labelReceivedCount;
		private System.Windows.Forms.TabPage tabPageFiles;
		private System.ComponentModel.Container components = null;
		/// <summary>
		/// A cutoff in DateTime ticks, compared with local creation and last-write ticks; 0 means
		/// no cutoff and forces the "all" view.
		/// </summary>
		private long watcherTimeStamp;
		/// <summary>
		/// The program Process.Start runs for each opened file; it stays empty until
		/// SetResultViewerName is called.
		/// </summary>
		private string resultViewerName;
		private System.Windows.Forms.ListView listViewFiles;
		private System.Windows.Forms.Label labelWatcherPath;
		private System.Windows.Forms.Label labelWatcherFolder;
		private System.Windows.Forms.Button buttonClose;
		private System.Windows.Forms.Button buttonCut;
		private System.Windows.Forms.Button buttonCopy;
		private System.Windows.Forms.GroupBox groupBox1;
		private System.Windows.Forms.ContextMenu contextMenuFiles;
		private System.Windows.Forms.MenuItem menuItemView;
		private System.Windows.Forms.MenuItem menuItemCopy;
		private System.Windows.Forms.MenuItem menuItemMove;
		private System.Windows.Forms.GroupBox groupBox2;
		private System.Windows.Forms.RadioButton radioButtonCurrent;
		private System.Windows.Forms.RadioButton radioButtonAll;
		private System.Windows.Forms.ColumnHeader columnHeaderFiles;
		private System.Windows.Forms.ColumnHeader columnHeaderReceived;

		/// <summary>
		/// Only stores the path; the folder check and watching wait for Load. No subscriber can be
		/// attached before the constructor returns, so an exception here reaches no handler.
		/// </summary>
		public ViewerForm(string aWatcherPath)
		{
			try
			{
				//
				// Required for Windows Form Designer support
				//
				InitializeComponent();
				watcherPath = aWatcherPath;
				watcherTimeStamp = 0;
				resultViewerName = string.Empty;
			}
			catch(Exception Ex)
			{
				raise_ExamViewerException(Ex);
	
			}
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			try
			{
				// When disposing is false the call comes from the finalizer, and managed objects
				// such as the watcher are left alone.
				if( disposing )
				{
					if (components != null) 
					{
						components.Dispose();
					}
					// A closed viewer stops watching, or it would reload and report on its folder.
					if (fileWatcher != null)
					{
						fileWatcher.Dispose();
					}
				}
			}
			finally
			{
				// Inside finally, the base form is disposed even if disposing the components or
				// the watcher throws.
				base.Dispose( disposing );
			}
		}

		/// <summary>
		/// Looks up each message and caption by key for the given culture and replaces the static
		/// strings and control texts; each call also passes the English text as a default.
		/// </summary>
		public void LoadTexts(string culture)
		{
			StudentLocalization.Localization localization = new StudentLocalization.Localization();
			localization.Init("TutorLanguage", Application.StartupPath);
			localization.Culture = culture;
			UNABLE_TO_OPEN = localization.GetString("EXAM_VIEWER_UNABLE_TO_OPEN", "Unable to open result file:");
			NO_FILES_SELECTED = localization.GetString("EXAM_VIEWER_NO_FILES_SELECTED", "No file(s) selected.");
			VIEWER_NOTIFICATION = localization.GetString("EXAM_VIEWER_VIEWER_NOTIFICATION", "Exam result viewer notification.");
			FOLDER_EXISTS_FAILURE = localization.GetString("EXAM_VIEWER_FOLDER_EXISTS_FAILURE", "Viewer folder does not exist. Closing the result file viewer.");
			VIEWER_ERROR = localization.GetString("EXAM_VIEWER_VIEWER_ERROR", "Exam result viever error.");
			VIEWER_DIRECTORY_ERROR = localization.GetString("EXAM_VIEWER_VIEWER_DIRECTORY_ERROR", "Directory does not exist. Unable to load files");
			DIALOG_COPY_SELECT_FOLDER = localization.GetString("EXAM_VIEWER_DIALOG_COPY_SELECT_FOLDER", "Select folder where to copy file(s)");
			DIALOG_CUT_SELECT_FOLDER = localization.GetString("EXAM_VIEWER_DIALOG_CUT_SELECT_FOLDER", "Select folder where to move file(s).");
			this.tabPageFiles.Text = localization.GetString("EXAM_VIEWER_FILES", "Files");
			this.groupBox2.Text = localization.GetString("EXAM_VIEWER_RECEIVED_FILES_OPTIONS", "Received files view options"); 
			this.radioButtonAll.Text = localization.GetString("EXAM_VIEWER_SHOW_ALL_RESULTS", "Show all result files");
			this.radioButtonCurrent.Text = localization.GetString("EXAM_VIEWER_SHOW_CURRENT_RESULTS", "Show current result files");
			this.groupBox1.Text = localization.GetString("EXAM_VIEWER_FILES", "Files");
			this.buttonView.Text = localization.GetString("EXAM_VIEWER_VIEW_SELECTED", "View selected");
			this.buttonCopy.Text = localization.GetString("EXAM_VIEWER_COPY_SELECTED", "Copy selected");
			this.buttonCut.Text = localization.GetString("EXAM_VIEWER_MOVE_SELECTED", "Move selected");
			this.labelWatcherFolder.Text = localization.GetString("EXAM_VIEWER_RECEIVED_TEST_FILES_FOLDER", "Received test files folder");
			this.labelRecivedText.Text = localization.GetString("EXAM_VIEWER_RECEIVED_FILES_COUNT", "Received files count:");
			this.columnHeaderFiles.Text = localization.GetString("EXAM_VIEWER_FILES", "Files");
			this.columnHeaderReceived.Text = localization.GetString("EXAM_VIEWER_RECEIVED", "Received");
			this.menuItemView.Text = localization.GetString("EXAM_VIEWER_VIEW_SELECTED_FILES", "View selected files");
			this.menuItemCopy.Text = localization.GetString("EXAM_VIEWER_COPY_SELECTED_FILES", "Copy selected files");	
			this.menuItemMove.Text = localization.GetString("EXAM_VIEWER_MOVE_SELECTED_FILES", "Move selected files");
			this.buttonClose.Text = localization.GetString("TEXT_CLOSE", "Close");
			this.Text = localization.GetString("EXAM_VIEWER_EXAM_RESULTS_VIEWER", "Exam result viewer");
		}

		/// <summary>
		/// LaunchResultViewer passes this value to Process.Start as the program to run, so set it
		/// before View is used.
		/// </summary>
		public void SetResultViewerName(string aViewerName)
		{
			try
			{
				resultViewerName = aViewerName;
			}
			catch(Exception Ex)
			{
				raise_ExamViewerException(Ex);
			}
		}

		/// <summary>
		/// A value of 0 checks "all" and disables "current" so the cutoff view can't be chosen. A
		/// nonzero value only re-enables "current" and leaves whichever radio button is checked.
		/// The list is then rebuilt with the new cutoff.
		/// </summary>
		public void SetWatcherTimeStamp(long aTime)
		{
			try
			{
				this.watcherTimeStamp = aTime;
				if(aTime == 0)
				{
					this.radioButtonAll.Checked = true;
					this.radioButtonCurrent.Enabled = false;	
				}
				else 
				{
					this.radioButtonCurrent.Enabled = true;
				}
				GetWatcherFiles(this.watcherPath);
			}
			catch(Exception Ex)
			{
				raise_ExamViewerException(Ex);
			}
		}

		/// <summary>
		/// The label and the watcher follow the new folder, but the list is not rebuilt here. It
		/// keeps the old names until the next watcher event, radio click or SetWatcherTimeStamp.
		/// Before Load the watcher is null, and the exception goes to ExamViewerException.
		/// </summary>
		public void SetWatcherPath(string aPath)
		{
			try
			{
				this.watcherPath = aPath;
				this.fileWatcher.Path = aPath;
				labelWatcherPath.Text = this.watcherPath;
			}
			catch(Exception Ex)
			{
				raise_ExamViewerException(Ex);
			}
		}

		public void SetLocation(Point aPoint)
		{
			try
			{
				this.Location = aPoint;
			}
			catch(Exception Ex)
			{
				raise_ExamViewerException(Ex);
			}
		}

		protected void raise_ExamViewerException(Exception aExamViewerException)
		{
			// Copying the delegate to a local first means a handler removed on another thread
			// between the null check and the call cannot leave a null to invoke.
			delegateExamViewerException handler = ExamViewerException;
			if(handler != null)
			{
				handler(aExamViewerException);
			}
		}

		/// <summary>
		/// The watcher has no SynchronizingObject, so its events arrive on a worker thread; Invoke
		/// re-enters this method on the UI thread and blocks until the reload ends. Writing a
		/// single file can raise several Changed events, and each one rebuilds the full list.
		/// </summary>
		private void OnFilesChanged(object source, FileSystemEventArgs e) 
		{
			try
			{
				if(this.InvokeRequired)
				{
					OnFilesChangedDelegate d = new OnFilesChangedDelegate( OnFilesChanged);
					this.Invoke( d, new object[] { source, e } );
				}
				else
				{
					GetWatcherFiles(this.watcherPath);	
				}
			}
			catch(Exception Ex)
			{
				raise_ExamViewerException(Ex);
			}
		}

		/// <summary>
		/// Same marshalling as OnFilesChanged, needed separately because the watcher's Renamed
		/// event uses the RenamedEventHandler signature.
		/// </summary>
		private void OnFilesRenamed(object source, RenamedEventArgs e)
		{
			try
			{
				if(this.InvokeRequired)
				{
					OnFilesRenamedDelegate d = new OnFilesRenamedDelegate( OnFilesRenamed);
					this.Invoke( d, new object[] { source, e } );
				}

				else
				{
					GetWatcherFiles(this.watcherPath);	
				}
			}
			catch(Exception Ex)
			{
				raise_ExamViewerException(Ex);
			}
		}

		/// <summary>
		/// The "current" radio button starts checked and the list starts in Descending sort on item
		/// text. The context menu repeats the three file buttons. MinimumSize equals MaximumSize,
		/// so the window keeps one size.
		/// </summary>
		private void InitializeComponent()
		{
			this.tabControl1 = new System.Windows.Forms.TabControl();
			this.tabPageFiles = new System.Windows.Forms.TabPage();
			this.groupBox2 = new System.Windows.Forms.GroupBox();
			this.radioButtonAll = new System.Windows.Forms.RadioButton();
			this.radioButtonCurrent = new System.Windows.Forms.RadioButton();
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.buttonView = new System.Windows.Forms.Button();
			this.buttonCopy = new System.Windows.Forms.Button();
			this.buttonCut = new System.Windows.Forms.Button();
			this.labelWatcherFolder = new System.Windows.Forms.Label();
			this.labelWatcherPath = new System.Windows.Forms.Label();
			this.labelReceivedCount = new System.Windows.Forms.Label();
			this.labelRecivedText = new System.Windows.Forms.Label();
			this.listViewFiles = new System.Windows.Forms.ListView();
			this.columnHeaderFiles = new System.Windows.Forms.ColumnHeader();
			this.columnHeaderReceived = new System.Windows.Forms.ColumnHeader();
			this.contextMenuFiles = new System.Windows.Forms.ContextMenu();
			this.menuItemView = new System.Windows.Forms.MenuItem();
			this.menuItemCopy = new System.Windows.Forms.MenuItem();
			this.menuItemMove = new System.Windows.Forms.MenuItem();
			this.buttonClose = new System.Windows.Forms.Button();
			this.tabControl1.SuspendLayout();
			this.tabPageFiles.SuspendLayout();
			this.groupBox2.SuspendLayout();
			this.groupBox1.SuspendLayout();
			this.SuspendLayout();
			// 
			// tabControl1
			// 
			this.tabControl1.Controls.Add(this.tabPageFiles);
			this.tabControl1.Location = new System.Drawing.Point(0, 3);
			this.tabControl1.Name = "tabControl1";
			this.tabControl1.SelectedIndex = 0;
			this.tabControl1.Size = new System.Drawing.Size(568, 397);
			this.tabControl1.TabIndex = 0;
			// 
			// tabPageFiles
			// 
			this.tabPageFiles.Controls.Add(this.groupBox2);
			this.tabPageFiles.Controls.Add(this.groupBox1);
			this.tabPageFiles.Controls.Add(this.labelWatcherFolder);
			this.tabPageFiles.Controls.Add(this.labelWatcherPath);
			this.tabPageFiles.Controls.Add(this.labelReceivedCount);
			this.tabPageFiles.Controls.Add(this.labelRecivedText);
			this.tabPageFiles.Controls.Add(this.listViewFiles);
			this.tabPageFiles.Controls.Add(this.buttonClose);
			this.tabPageFiles.Location = new System.Drawing.Point(4, 22);
			this.tabPageFiles.Name = "tabPageFiles";
			this.tabPageFiles.Size = new System.Drawing.Size(560, 371);
			this.tabPageFiles.TabIndex = 0;
			this.tabPageFiles.Text = "Files";
			// 
			// groupBox2
			// 
			this.groupBox2.Controls.Add(this.radioButtonAll);
			this.groupBox2.Controls.Add(this.radioButtonCurrent);
			this.groupBox2.Location = new System.Drawing.Point(8, 288);
			this.groupBox2.Name = "groupBox2";
			this.groupBox2.Size = new System.Drawing.Size(448, 72);
			this.groupBox2.TabIndex = 10;
			this.groupBox2.TabStop = false;
			this.groupBox2.Text = "Received files view options";
			// 
			// radioButtonAll
			// 
			this.radioButtonAll.Location = new System.Drawing.Point(8, 40);
			this.radioButtonAll.Name = "radioButtonAll";
			this.radioButtonAll.Size = new System.Drawing.Size(240, 24);
			this.radioButtonAll.TabIndex = 1;
			this.radioButtonAll.Text = "Show all result files";
			this.radioButtonAll.Click += new System.EventHandler(this.radioButtonAll_Click);
			// 
			// radioButtonCurrent
			// 
			this.radioButtonCurrent.Checked = true;
			this.radioButtonCurrent.Location = new System.Drawing.Point(8, 16);
			this.radioButtonCurrent.Name = "radioButtonCurrent";
			this.radioButtonCurrent.Size = new System.Drawing.Size(240, 24);
			this.radioButtonCurrent.TabIndex = 0;
			this.radioButtonCurrent.TabStop = true;
			this.radioButtonCurrent.Text = "Show current result files";
			this.radioButtonCurrent.Click += new System.EventHandler(this.radioButtonCurrent_Click);
			// 
			// groupBox1
			// 
			this.groupBox1.Controls.Add(this.buttonView);
			this.groupBox1.Controls.Add(this.buttonCopy);
			this.groupBox1.Controls.Add(this.buttonCut);
			this.groupBox1.Location = new System.Drawing.Point(456, 22);
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.Size = new System.Drawing.Size(101, 141);
			this.groupBox1.TabIndex = 9;
			this.groupBox1.TabStop = false;
			this.groupBox1.Text = "Files";
			// 
			// buttonView
			// 
			this.buttonView.Location = new System.Drawing.Point(8, 18);
			this.buttonView.Name = "buttonView";
			this.buttonView.Size = new System.Drawing.Size(88, 24);
			this.buttonView.TabIndex = 1;
			this.buttonView.Text = "View selected";
			this.buttonView.Click += new System.EventHandler(this.buttonView_Click);
			// 
			// buttonCopy
			// 
			this.buttonCopy.Location = new System.Drawing.Point(8, 59);
			this.buttonCopy.Name = "buttonCopy";
			this.buttonCopy.Size = new System.Drawing.Size(88, 24);
			this.buttonCopy.TabIndex = 2;
			this.buttonCopy.Text = "Copy selected";
			this.buttonCopy.Click += new System.EventHandler(this.buttonCopy_Click);
			// 
			// buttonCut
			// 
			this.buttonCut.Location = new System.Drawing.Point(8, 102);
			this.buttonCut.Name = "buttonCut";
			this.buttonCut.Size = new System.Drawing.Size(88, 24);
			this.buttonCut.TabIndex = 8;
			this.buttonCut.Text = "Move selected";
			this.buttonCut.Click += new System.EventHandler(this.buttonCut_Click);
			// 
			// labelWatcherFolder
			// 
			this.labelWatcherFolder.Location = new System.Drawing.Point(0, 8);
			this.labelWatcherFolder.Name = "labelWatcherFolder";
			this.labelWatcherFolder.Size = new System.Drawing.Size(128, 16);
			this.labelWatcherFolder.TabIndex = 6;
			this.labelWatcherFolder.Text = "Received test files folder";
			// 
			// labelWatcherPath
			// 
			this.labelWatcherPath.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.labelWatcherPath.Location = new System.Drawing.Point(125, 8);
			this.labelWatcherPath.Name = "labelWatcherPath";
			this.labelWatcherPath.Size = new System.Drawing.Size(427, 16);
			this.labelWatcherPath.TabIndex = 5;
			// 
			// labelReceivedCount
			// 
			this.labelReceivedCount.Location = new System.Drawing.Point(115, 267);
			this.labelReceivedCount.Name = "labelReceivedCount";
			this.labelReceivedCount.Size = new System.Drawing.Size(48, 13);
			this.labelReceivedCount.TabIndex = 4;
			// 
			// labelRecivedText
			// 
			this.labelRecivedText.Location = new System.Drawing.Point(8, 267);
			this.labelRecivedText.Name = "labelRecivedText";
			this.labelRecivedText.Size = new System.Drawing.Size(112, 16);
			this.labelRecivedText.TabIndex = 3;
			this.labelRecivedText.Text = "Received files count:";
			// 
			// listViewFiles
			// 
			this.listViewFiles.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
																							 this.columnHeaderFiles,
																							 this.columnHeaderReceived});
			this.listViewFiles.ContextMenu = this.contextMenuFiles;
			this.listViewFiles.FullRowSelect = true;
			this.listViewFiles.GridLines = true;
			this.listViewFiles.HideSelection = false;
			this.listViewFiles.Location = new System.Drawing.Point(0, 24);
			this.listViewFiles.Name = "listViewFiles";
			this.listViewFiles.Size = new System.Drawing.Size(456, 232);
			this.listViewFiles.Sorting = System.Windows.Forms.SortOrder.Descending;
			this.listViewFiles.TabIndex = 0;
			this.listViewFiles.View = System.Windows.Forms.View.Details;
			this.listViewFiles.ColumnClick += new System.Windows.Forms.ColumnClickEventHandler(this.listViewFiles_ColumnClick);
			// 
			// columnHeaderFiles
			// 
			this.columnHeaderFiles.Text = "Files";
			this.columnHeaderFiles.Width = 330;
			// 
			// columnHeaderReceived
			// 
			this.columnHeaderReceived.Text = "Received";
			this.columnHeaderReceived.Width = 122;
			// 
			// contextMenuFiles
			// 
			this.contextMenuFiles.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																							  this.menuItemView,
																							  this.menuItemCopy,
																							  this.menuItemMove});
			// 
			// menuItemView
			// 
			this.menuItemView.Index = 0;
			this.menuItemView.Text = "View selected files";
			this.menuItemView.Click += new System.EventHandler(this.menuItemView_Click);
			// 
			// menuItemCopy
			// 
			this.menuItemCopy.Index = 1;
			this.menuItemCopy.Text = "Copy selected files";
			this.menuItemCopy.Click += new System.EventHandler(this.menuItemCopy_Click);
			// 
			// menuItemMove
			// 
			this.menuItemMove.Index = 2;
			this.menuItemMove.Text = "Move selected files";
			this.menuItemMove.Click += new System.EventHandler(this.menuItemMove_Click);
			// 
			// buttonClose
			// 
			this.buttonClose.Location = new System.Drawing.Point(464, 232);
			this.buttonClose.Name = "buttonClose";
			this.buttonClose.Size = new System.Drawing.Size(88, 23);
			this.buttonClose.TabIndex = 7;
			this.buttonClose.Text = "Close";
			this.buttonClose.Click += new System.EventHandler(this.buttonClose_Click);
			// 
			// ViewerForm
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(568, 398);
			this.Controls.Add(this.tabControl1);
			this.MaximizeBox = false;
			this.MaximumSize = new System.Drawing.Size(576, 432);
			this.MinimizeBox = false;
			this.MinimumSize = new System.Drawing.Size(576, 432);
			this.Name = "ViewerForm";
			this.Text = "Exam result viewer";
			this.Load += new System.EventHandler(this.ViewerForm_Load);
			this.tabControl1.ResumeLayout(false);
			this.tabPageFiles.ResumeLayout(false);
			this.groupBox2.ResumeLayout(false);
			this.groupBox1.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		/// <summary>
		/// Opens each selected file with a separate start of the configured program. If
		/// Process.Start throws, for example with no viewer name set, the loop ends and the
		/// remaining files are not opened.
		/// </summary>
		private void LaunchResultViewer()
		{
			try
			{
				if(this.listViewFiles.SelectedItems.Count > 0)
				{
					string fileName = null;
					for(int i = 0; i < this.listViewFiles.SelectedItems.Count; i++)
					{
						// The item's text is the file name.
						fileName = Path.Combine(this.watcherPath, this.listViewFiles.SelectedItems[i].Text);
						if(File.Exists(fileName))
						{
							string quote = "\"";
							// The path is wrapped in quotes so a folder or name containing spaces
							// reaches the program as one argument.
							fileName = quote + fileName + quote;
							Process.Start(this.resultViewerName, fileName);
						}
						else
						{
							// The not-found message shows the path without quotes, because quoting
							// happens only in the found branch.
							MessageBox.Show(UNABLE_TO_OPEN + fileName);
						}
					}
				}
				else 
				{
					MessageBox.Show(NO_FILES_SELECTED, VIEWER_NOTIFICATION);
				}
			}
			catch(Exception Ex)
			{
				raise_ExamViewerException(Ex);
			}
		}

		/// <summary>
		/// If the folder is missing, a message is shown and the form closes without a watcher.
		/// Otherwise the list is filled before events are enabled, so no watcher reload can
		/// interleave with the first load.
		/// </summary>
		private void ViewerForm_Load(object sender, System.EventArgs e)
		{
			try
			{
				if(CheckWatcherFolder(this.watcherPath))
				{
					this.fileWatcher = new FileSystemWatcher();
					GetWatcherFiles(this.watcherPath);
					this.labelWatcherPath.Text = this.watcherPath;
					this.fileWatcher.Path = this.watcherPath;
					// watch for files with filter: FILE_TYPE
					this.fileWatcher.Filter = FILE_TYPE;
					// Add event handlers
					this.fileWatcher.Created += new FileSystemEventHandler(this.OnFilesChanged);
					this.fileWatcher.Changed += new FileSystemEventHandler(this.OnFilesChanged);
					this.fileWatcher.Deleted += new FileSystemEventHandler(this.OnFilesChanged);
					this.fileWatcher.Renamed += new RenamedEventHandler(this.OnFilesRenamed);
					// Begin watching file events.
					this.fileWatcher.EnableRaisingEvents = true;
				}
				else 
				{
					MessageBox.Show(FOLDER_EXISTS_FAILURE, VIEWER_ERROR);
					this.Close();
				}
			}
			catch(Exception Ex)
			{
				raise_ExamViewerException(Ex);
			}
		}

		/// <summary>
		/// Clears and refills the list, and sets the count label to the number of items added. If
		/// the folder is gone, a message is shown and the old items and count stay as they were.
		/// </summary>
		private void GetWatcherFiles(string aPath)
		{
			try
			{
				int filesCount = 0;
				if(CheckWatcherFolder(aPath))
				{
					this.listViewFiles.Items.Clear();
					// The .NET pattern matching for a three-letter extension also returns longer
					// extensions that start with it, such as ".rslx".
					string[] test_ArchiveFiles = Directory.GetFiles(aPath,FILE_TYPE);
					System.Windows.Forms.ListViewItem newListViewItem = null;

					for(int i = 0; i < test_ArchiveFiles.Length; i++)
					{
						if(radioButtonAll.Checked == true)
						{
							filesCount++;
							newListViewItem = new ListViewItem(Path.GetFileName(test_ArchiveFiles[i]));
							// Shows whichever of the two times is later. A copied file, for
							// example, can have a creation time of 10:00 and a kept write time of
							// 09:00, and shows 10:00.
							if( File.GetCreationTime(test_ArchiveFiles[i]).Ticks > File.GetLastWriteTime(test_ArchiveFiles[i]).Ticks)
							{
								newListViewItem.SubItems.Add(File.GetCreationTime(test_ArchiveFiles[i]).ToString());
							}
							else 
							{
									newListViewItem.SubItems.Add(File.GetLastWriteTime(test_ArchiveFiles[i]).ToString());
							}
							this.listViewFiles.Items.Add(newListViewItem);	
						}

						else 
						{
							// A file listed a moment ago may already have been deleted, so it is
							// checked again before its times are read.
							if(File.Exists(test_ArchiveFiles[i]))
							{
								long lastWriteTime = File.GetLastWriteTime(test_ArchiveFiles[i]).Ticks;
								long lastCreateTime = File.GetCreationTime(test_ArchiveFiles[i]).Ticks;
								long currentFileTicks = watcherTimeStamp;
								// A file is shown if either time is strictly after the cutoff.
								// With a stamp of 100, created 90 and written 120 is shown;
								// created 90 and written 100 is hidden.
								if(currentFileTicks < lastCreateTime || currentFileTicks < lastWriteTime)
								{
									filesCount++;
									newListViewItem = new ListViewItem(Path.GetFileName(test_ArchiveFiles[i]));
									if(lastCreateTime > lastWriteTime)
									{
										newListViewItem.SubItems.Add(File.GetCreationTime(test_ArchiveFiles[i]).ToString());
									}
									else 
									{
										newListViewItem.SubItems.Add(File.GetLastWriteTime(test_ArchiveFiles[i]).ToString());
									}
									this.listViewFiles.Items.Add(newListViewItem);	
								}
							}
						}
					}
					this.labelReceivedCount.Text = filesCount.ToString();
				}
				else 
				{
					MessageBox.Show(VIEWER_DIRECTORY_ERROR);
				}
			}
			catch(Exception Ex)
			{
				raise_ExamViewerException(Ex);
			}
		}

		/// <summary>
		/// Puts the full paths of the selection on the clipboard as a FileDrop list. With nothing
		/// selected the array is empty, and true keeps the data after the application exits.
		/// </summary>
		private void CopySelectedFilesToClipBoard()
		{

			string[] sourceFiles = new string[this.listViewFiles.SelectedItems.Count];
			
			if(0 < this.listViewFiles.SelectedItems.Count)
			{
				for(int i=0; i < this.listViewFiles.SelectedItems.Count; i++)
				{
					// The item's text is the file name, joined to the watched folder.
					sourceFiles[i] = Path.Combine(this.watcherPath, this.listViewFiles.SelectedItems[i].Text);
				}

			}
			Clipboard.SetDataObject(new DataObject(DataFormats.FileDrop, sourceFiles), true);
		}

		/// <summary>
		/// The folder dialog opens only when something is selected. Each file is copied into the
		/// chosen folder under the same name, with the paths joined by a backslash.
		/// </summary>
		private void CopyFilesUsingDialog()
		{
			if(listViewFiles.SelectedItems.Count > 0)
			{
				
				try
				{
					string fileName = null;
					string sourceFilePath = null;
					string destinationFilePath = null;
					FolderBrowserDialog dialog = new FolderBrowserDialog();
					dialog.RootFolder = Environment.SpecialFolder.MyComputer;
					dialog.Description = DIALOG_COPY_SELECT_FOLDER;
					if(dialog.ShowDialog() == DialogResult.OK)
					{
						for(int i=0; i < this.listViewFiles.SelectedItems.Count; i++)
						{
							fileName = this.listViewFiles.SelectedItems[i].Text;
							sourceFilePath = this.watcherPath + "\\" + fileName;
							destinationFilePath = dialog.SelectedPath + "\\" + fileName;
							// Passing true replaces an existing file of the same name. Any
							// exception ends the loop, and files already copied stay copied.
							File.Copy(sourceFilePath, destinationFilePath, true);
						}
					}
				}

				catch(Exception Ex)
				{
					raise_ExamViewerException(Ex);
				}
			}
			else 
			{
				MessageBox.Show(NO_FILES_SELECTED, VIEWER_NOTIFICATION);
			}
		}

		/// <summary>
		/// Moves the selection to the chosen folder. The watcher's Deleted events queue on the UI
		/// thread behind this loop, so SelectedItems does not change while it runs.
		/// </summary>
		private void CutFilesUsingDialog()
		{
			if(listViewFiles.SelectedItems.Count > 0)
			{
				
				try
				{
					string fileName = null;
					string sourceFilePath = null;
					string destinationFilePath = null;
					FolderBrowserDialog dialog = new FolderBrowserDialog();
					dialog.RootFolder = Environment.SpecialFolder.MyComputer;
					dialog.Description = DIALOG_CUT_SELECT_FOLDER;
					if(dialog.ShowDialog() == DialogResult.OK)
					{
						for(int i=0; i < this.listViewFiles.SelectedItems.Count; i++)
						{
							fileName = this.listViewFiles.SelectedItems[i].Text;
							sourceFilePath = this.watcherPath + "\\" + fileName;
							destinationFilePath = dialog.SelectedPath + "\\" + fileName;
							// File.Move does not overwrite, so a same-named file in the target
							// throws; the loop then stops, and earlier files stay moved.
							File.Move(sourceFilePath, destinationFilePath);
						}
					}
				}

				catch(Exception Ex)
				{
					raise_ExamViewerException(Ex);
				}
			}
			else 
			{
				MessageBox.Show(NO_FILES_SELECTED, VIEWER_NOTIFICATION);
			}
		}

		private void buttonClose_Click(object sender, System.EventArgs e)
		{
			this.Close();
		}

		/// <summary>
		/// Directory.Exists returns false rather than throwing for null, empty or inaccessible
		/// paths, so callers need no try block around this check.
		/// </summary>
		private bool CheckWatcherFolder(string aFolder)
		{
			if(Directory.Exists(aFolder))
			{
				return true;
			}
			else 
			{
				return false;
			}
		}

		private void buttonCut_Click(object sender, System.EventArgs e)
		{
			CutFilesUsingDialog();
		}

		private void buttonCopy_Click(object sender, System.EventArgs e)
		{
			CopyFilesUsingDialog();
		}

		private void menuItemCopy_Click(object sender, System.EventArgs e)
		{
			CopyFilesUsingDialog();
		}

		private void menuItemMove_Click(object sender, System.EventArgs e)
		{
			CutFilesUsingDialog();
		}

		private void buttonView_Click(object sender, System.EventArgs e)
		{
			LaunchResultViewer();
		}

		private void menuItemView_Click(object sender, System.EventArgs e)
		{
			LaunchResultViewer();
		}

		/// <summary>
		/// A radio button's Checked is already updated when Click fires, so the reload sees the
		/// newly chosen view.
		/// </summary>
		private void radioButtonCurrent_Click(object sender, System.EventArgs e)
		{
			GetWatcherFiles(this.watcherPath);
		}

		private void radioButtonAll_Click(object sender, System.EventArgs e)
		{
			GetWatcherFiles(this.watcherPath);
		}

		/// <summary>
		/// Gives a comparer for the clicked column index in place of the designer's Descending text
		/// sort; the sort order of the comparer is not set here.
		/// </summary>
		private void listViewFiles_ColumnClick(object sender, System.Windows.Forms.ColumnClickEventArgs e)
		{
			try
			{
				// Set the ListViewItemSorter property to a new ListViewItemComparer 
				// object. Setting this property immediately sorts the 
				// ListView using the ListViewItemComparer object.
				listViewFiles.ListViewItemSorter = new ListViewSortFormNamespace.ListViewItemComparer(e.Column);
				listViewFiles.Sort();
			}
			catch(Exception Ex)
			{
				raise_ExamViewerException(Ex);
			}
		}
	}
}
