/*
 * Runs the teacher-side browser window, which shows one tab per classroom session and keeps a
 * CSessionInformation object for each one in sessionList. Data from the external connection
 * reaches ExtAppReceiver, which marshals it to the UI thread and into ExtReceiveMessage. That
 * method creates or deletes sessions by message id, or parses command strings and acts on them.
 * Toolbar, menu and address-box handlers act on the session whose name equals activeSessionName.
 * Follow mode, settings and frame lists are serialized as CCommandList contents and pushed to
 * clients through cmcConnection. Sessions call back into the form through the delegates wired by
 * HookSessionEvents to keep the title, status bar, address box and buttons current.
 */
namespace TeacherBrowser
{
	using System;
	using System.Drawing;
	using System.Collections;
	using System.Windows.Forms;
	using System.Runtime.Serialization.Formatters.Binary;
	using System.IO;
	using System.Data;
	using System.Globalization;
	using System.Resources;
	using System.Text;
	using System.Threading;
	using Microsoft.Win32;
	using System.Runtime.InteropServices;
	using NBrowserTool;
	using NCommandList;
	using NSessionInformation;
	using Pridelio.ExternalApplicationUtil;
	using CMCCommon;
	using Logger;
	using System.Runtime.ExceptionServices;
	using System.Diagnostics;
	
	
	public partial class Form1 : System.Windows.Forms.Form
	{
		/// <summary>
		/// Designer-created menu, toolbar and status bar controls; InitializeComponent gives them
		/// English captions, which LocalisateUITexts later replaces with resource strings when a
		/// localized resource set is found.
		/// </summary>
		private System.Windows.Forms.MainMenu MainMenuBrowser;
		private System.Windows.Forms.ToolBar ToolBarButtons;
		private System.Windows.Forms.ToolBar ToolBarAddress;
		private System.Windows.Forms.ImageList ImageListToolbarButtons;
		private System.Windows.Forms.ToolBarButton ToolBarButtonsSeparator1Button;
		private System.Windows.Forms.ToolBarButton ToolBarButtonsBackButton;
		private System.Windows.Forms.ToolBarButton ToolBarButtonsForwardButton;
		private System.Windows.Forms.ToolBarButton ToolBarButtonsStopButton;
		private System.Windows.Forms.ToolBarButton ToolBarButtonsRefreshButton;
		private System.Windows.Forms.ToolBarButton ToolBarButtonsHomeButton;
		private System.Windows.Forms.ToolBarButton ToolBarButtonsSearchButton;
		private System.Windows.Forms.ToolBarButton ToolBarButtonsPrintButton;
		private System.Windows.Forms.ToolBarButton ToolBarButtonsSeparator2Button;
		private System.Windows.Forms.ToolBarButton ToolBarButtonsSendButton;
		private System.Windows.Forms.ToolBarButton ToolBarButtonsFollowButton;
		private System.Windows.Forms.ToolBarButton ToolBarButtonsSettingsButton;
		private System.Windows.Forms.MenuItem MainMenuItemFile;
		private System.Windows.Forms.MenuItem MainMenuItemView;
		private System.Windows.Forms.MenuItem MainMenuItemGo;
		private System.Windows.Forms.MenuItem MainMenuItemFavorites;
		private System.Windows.Forms.MenuItem MainMenuItemHelp;
		private System.Windows.Forms.MenuItem MenuItemOpenFile;
		private System.Windows.Forms.MenuItem MenuItemPrint;
		private System.Windows.Forms.MenuItem MenuItemClose;
		private System.Windows.Forms.MenuItem MenuItemToolbar;
		private System.Windows.Forms.MenuItem MenuItemStatusbar;
		private System.Windows.Forms.MenuItem MenuItemViewSeparator1;
		private System.Windows.Forms.MenuItem MenuItemRefresh;
		private System.Windows.Forms.MenuItem MenuItemStop;
		private System.Windows.Forms.MenuItem MenuItemBack;
		private System.Windows.Forms.MenuItem MenuItemForward;
		private System.Windows.Forms.MenuItem MenuItemHome;
		private System.Windows.Forms.MenuItem MenuItemSearch;
		private System.Windows.Forms.MenuItem MenuItemAbout;
		private System.Windows.Forms.StatusBar StatusBarBrowserFooter;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		/// <summary>
		/// Base name handed to ResourceManager.CreateFileBasedResourceManager; Form1_Load sets it
		/// to "StudyLocalization" before setLocalCulture reads it.
		/// </summary>
		private String resourceName = null;
		/// <summary>
		/// Stays null until setLocalCulture succeeds; while it is null, getLocalizedTextFromArray
		/// catches the failed lookup and returns "".
		/// </summary>
		private System.Resources.ResourceManager browserResourceManager = null;
		/// <summary>
		/// CSessionInformation entries, one per session. ArrangeSessions swaps in a reordered list
		/// with "ALL" first and the other names sorted, and UpdateSessions uses a list index
		/// directly as a tab index, so the list order and the tab order are expected to match.
		/// </summary>
		private System.Collections.ArrayList sessionList;
		/// <summary>
		/// Counted apart from sessionList.Count: CreateNewSession increments it after a successful
		/// create, and ExtReceiveMessage decrements it after a delete that returns 0; at zero or
		/// below the browser closes.
		/// </summary>
		private int sessionCount = 0;
		private TabControl tabControlSessions;
		private Label LabelAddress;
		private ComboBox comboBoxAddress;
		/// <summary>
		/// Delegates used with Control.Invoke to marshal session work onto the UI thread; a result
		/// of 0 means success, which callers test by comparing the boxed result's ToString() with
		/// "0".
		/// </summary>
		public delegate short CreateSessionDelegate(string aSessionName,object aClassroom,object aSession);
		public delegate short DeleteSessionDelegate(object aClassroom,object aSession);
		public delegate short GoHomeDelegate(object aClassroom,object aSession);
		public delegate short UpdateSessionsDelegate();
		private OpenFileDialog openFileDialogWebPage;
		/// <summary>
		/// Name of the session that the toolbar, menu and address-box handlers act on, matched with
		/// CompareTo against GetSessionName().
		/// </summary>
		private String activeSessionName;
		/// <summary>
		/// Set just before a session is created or deleted, so that the SelectedIndexChanged raised
		/// by rebuilding or removing tabs is consumed once instead of overwriting
		/// activeSessionName.
		/// </summary>
		private Boolean activateSession = false;
		FormSettings settingsForm = null;
		FormAbout aboutForm = null;
		CBrowserTool browserTool;
		/// <summary>
		/// Toolbar buttons that no longer fit across the form width; SetContextMenuItems rebuilds
		/// this list on each resize and toolbarDropDown_Click looks its entries up by text.
		/// </summary>
		ArrayList lostToolBarButtons = null;
		/// <summary>
		/// Set when the selected tab changes and consumed by the next
		/// comboBoxAddress_SelectedIndexChanged, so the address text swapped in by the tab switch
		/// does not start a navigation.
		/// </summary>
		Boolean sessionTabChanged = false;
		private ContextMenu contextMenuHiddenButtons;
		private Button buttonHiddenToolBarButtons;
		private MenuItem menuItemHelp;
		string[] sessionClients = null;
		/// <summary>
		/// One-column table ("url") filled from the TypedURLs registry key; FilterComboBox reads it
		/// through a DataView to fill the address drop-down.
		/// </summary>
		DataTable urlDataTable = null;
		/// <summary>
		/// Set by arrow and shift keys in comboBoxAddress_KeyDown; while it is set, the next KeyUp
		/// skips refiltering and SelectedIndexChanged skips navigating.
		/// </summary>
		Boolean cursorPressed = false;
		private ContextMenu contextMenuPolicyList;
		private MenuItem menuItemPolicyListBlocked;
		private MenuItem menuItemPolicyListAllowed;
		Form1.ExtAppReceiver extReceiver = null;
		/// <summary>
		/// Channel that PassData uses to send bytes to a classroom and destination pair;
		/// Form1_Closing stops it, disposes it and sets it back to null.
		/// </summary>
		Pridelio.ExternalApplicationUtil.ExternalAppUtilConnection cmcConnection = null;
		/// <summary>
		/// Used by CloseBrowser to post itself back onto the UI thread.
		/// </summary>
		delegate void delegateCloseBrowser();
		
		/// <summary>
		/// Builds the designer controls; if InitializeComponent throws, the finally block disposes
		/// the partly built form before the exception leaves the constructor.
		/// </summary>
		public Form1()
		{
			var constructorSucceeded = false;
			try
			{
				InitializeComponent();
				// Set only after InitializeComponent returns, so any exception inside it leaves
				// the flag false and triggers the cleanup below.
				constructorSucceeded = true;
			}
			finally
			{
				if (!constructorSucceeded)
				{
					// Calls the base implementation directly, so the overridden Dispose, and with
					// it ReleaseResources and its Application.Exit, does not run for a form that
					// never finished building.
					base.Dispose(true);
				}
			}
		}
		
		/// <summary>
		/// Called from Dispose(true): drops the session list, disposes browserTool and the
		/// component container, then calls Application.Exit, so disposing this form also ends the
		/// application's message loops.
		/// </summary>
		void ReleaseResources()
		{
			sessionList = null;
			CBrowserTool t0 = browserTool;
			if(t0 != null) {
				t0.Dispose();
			}
			System.ComponentModel.IContainer t1 = components;
			if(t1 != null) {
				t1.Dispose();
			}
			Application.Exit();
			// Keeps the form reachable up to this point; the same call closes most methods in this
			// class.
			GC.KeepAlive(this);
		}		
		
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Form1));
			this.MainMenuBrowser = new System.Windows.Forms.MainMenu(components);
			this.MainMenuItemFile = new System.Windows.Forms.MenuItem();
			this.MenuItemOpenFile = new System.Windows.Forms.MenuItem();
			this.MenuItemPrint = new System.Windows.Forms.MenuItem();
			this.MenuItemClose = new System.Windows.Forms.MenuItem();
			this.MainMenuItemView = new System.Windows.Forms.MenuItem();
			this.MenuItemToolbar = new System.Windows.Forms.MenuItem();
			this.MenuItemStatusbar = new System.Windows.Forms.MenuItem();
			this.MenuItemViewSeparator1 = new System.Windows.Forms.MenuItem();
			this.MenuItemRefresh = new System.Windows.Forms.MenuItem();
			this.MenuItemStop = new System.Windows.Forms.MenuItem();
			this.MainMenuItemGo = new System.Windows.Forms.MenuItem();
			this.MenuItemBack = new System.Windows.Forms.MenuItem();
			this.MenuItemForward = new System.Windows.Forms.MenuItem();
			this.MenuItemHome = new System.Windows.Forms.MenuItem();
			this.MenuItemSearch = new System.Windows.Forms.MenuItem();
			this.MainMenuItemFavorites = new System.Windows.Forms.MenuItem();
			this.MainMenuItemHelp = new System.Windows.Forms.MenuItem();
			this.MenuItemAbout = new System.Windows.Forms.MenuItem();
			this.menuItemHelp = new System.Windows.Forms.MenuItem();
			this.ToolBarButtons = new System.Windows.Forms.ToolBar();
			this.ToolBarButtonsSeparator1Button = new System.Windows.Forms.ToolBarButton();
			this.ToolBarButtonsBackButton = new System.Windows.Forms.ToolBarButton();
			this.ToolBarButtonsForwardButton = new System.Windows.Forms.ToolBarButton();
			this.ToolBarButtonsStopButton = new System.Windows.Forms.ToolBarButton();
			this.ToolBarButtonsRefreshButton = new System.Windows.Forms.ToolBarButton();
			this.ToolBarButtonsHomeButton = new System.Windows.Forms.ToolBarButton();
			this.ToolBarButtonsSearchButton = new System.Windows.Forms.ToolBarButton();
			this.ToolBarButtonsPrintButton = new System.Windows.Forms.ToolBarButton();
			this.ToolBarButtonsSeparator2Button = new System.Windows.Forms.ToolBarButton();
			this.ToolBarButtonsSendButton = new System.Windows.Forms.ToolBarButton();
			this.ToolBarButtonsFollowButton = new System.Windows.Forms.ToolBarButton();
			this.ToolBarButtonsSettingsButton = new System.Windows.Forms.ToolBarButton();
			this.contextMenuHiddenButtons = new System.Windows.Forms.ContextMenu();
			this.ImageListToolbarButtons = new System.Windows.Forms.ImageList(this.components);
			this.ToolBarAddress = new System.Windows.Forms.ToolBar();
			this.tabControlSessions = new System.Windows.Forms.TabControl();
			this.StatusBarBrowserFooter = new System.Windows.Forms.StatusBar();
			this.LabelAddress = new System.Windows.Forms.Label();
			this.comboBoxAddress = new System.Windows.Forms.ComboBox();
			this.contextMenuPolicyList = new System.Windows.Forms.ContextMenu();
			this.menuItemPolicyListBlocked = new System.Windows.Forms.MenuItem();
			this.menuItemPolicyListAllowed = new System.Windows.Forms.MenuItem();
			this.openFileDialogWebPage = new System.Windows.Forms.OpenFileDialog();
			this.buttonHiddenToolBarButtons = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// MainMenuBrowser
			// 
			this.MainMenuBrowser.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																							 this.MainMenuItemFile,
																							 this.MainMenuItemView,
																							 this.MainMenuItemGo,
																							 this.MainMenuItemFavorites,
																							 this.MainMenuItemHelp});
			// 
			// MainMenuItemFile
			// 
			this.MainMenuItemFile.Index = 0;
			this.MainMenuItemFile.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																							 this.MenuItemOpenFile,
																							 this.MenuItemPrint,
																							 this.MenuItemClose});
			this.MainMenuItemFile.Text = "File";
			// 
			// MenuItemOpenFile
			// 
			this.MenuItemOpenFile.Index = 0;
			this.MenuItemOpenFile.Text = "Open File";
			this.MenuItemOpenFile.Click += new System.EventHandler(this.MenuItemOpenFile_Click);
			// 
			// MenuItemPrint
			// 
			this.MenuItemPrint.Index = 1;
			this.MenuItemPrint.Text = "Print";
			this.MenuItemPrint.Click += new System.EventHandler(this.MenuItemPrint_Click);
			// 
			// MenuItemClose
			// 
			this.MenuItemClose.Index = 2;
			this.MenuItemClose.Text = "Close";
			this.MenuItemClose.Click += new System.EventHandler(this.MenuItemClose_Click);
			// 
			// MainMenuItemView
			// 
			this.MainMenuItemView.Index = 1;
			this.MainMenuItemView.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																							  this.MenuItemToolbar,
																							  this.MenuItemStatusbar,
																							  this.MenuItemViewSeparator1,
																							  this.MenuItemRefresh,
																							  this.MenuItemStop});
			this.MainMenuItemView.Text = "View";
			// 
			// MenuItemToolbar
			// 
			this.MenuItemToolbar.Checked = true;
			this.MenuItemToolbar.Index = 0;
			this.MenuItemToolbar.Text = "Toolbar";
			this.MenuItemToolbar.Click += new System.EventHandler(this.MenuItemToolbar_Click);
			// 
			// MenuItemStatusbar
			// 
			this.MenuItemStatusbar.Checked = true;
			this.MenuItemStatusbar.Index = 1;
			this.MenuItemStatusbar.Text = "Statusbar";
			this.MenuItemStatusbar.Click += new System.EventHandler(this.MenuItemStatusbar_Click);
			// 
			// MenuItemViewSeparator1
			// 
			this.MenuItemViewSeparator1.Index = 2;
			this.MenuItemViewSeparator1.Text = "-";
			// 
			// MenuItemRefresh
			// 
			this.MenuItemRefresh.Index = 3;
			this.MenuItemRefresh.Text = "Refresh";
			this.MenuItemRefresh.Click += new System.EventHandler(this.MenuItemRefresh_Click);
			// 
			// MenuItemStop
			// 
			this.MenuItemStop.Index = 4;
			this.MenuItemStop.Text = "Stop";
			this.MenuItemStop.Click += new System.EventHandler(this.MenuItemStop_Click);
			// 
			// MainMenuItemGo
			// 
			this.MainMenuItemGo.Index = 2;
			this.MainMenuItemGo.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																							this.MenuItemBack,
																							this.MenuItemForward,
																							this.MenuItemHome,
																							this.MenuItemSearch});
			this.MainMenuItemGo.Text = "Go";
			// 
			// MenuItemBack
			// 
			this.MenuItemBack.Index = 0;
			this.MenuItemBack.Text = "Back";
			this.MenuItemBack.Click += new System.EventHandler(this.MenuItemBack_Click);
			// 
			// MenuItemForward
			// 
			this.MenuItemForward.Index = 1;
			this.MenuItemForward.Text = "Forward";
			this.MenuItemForward.Click += new System.EventHandler(this.MenuItemForward_Click);
			// 
			// MenuItemHome
			// 
			this.MenuItemHome.Index = 2;
			this.MenuItemHome.Text = "Home";
			this.MenuItemHome.Click += new System.EventHandler(this.MenuItemHome_Click);
			// 
			// MenuItemSearch
			// 
			this.MenuItemSearch.Index = 3;
			this.MenuItemSearch.Text = "Search";
			this.MenuItemSearch.Click += new System.EventHandler(this.MenuItemSearch_Click);
			// 
			// MainMenuItemFavorites
			// 
			this.MainMenuItemFavorites.Index = 3;
			this.MainMenuItemFavorites.Text = "Favorites";
			// 
			// MainMenuItemHelp
			// 
			this.MainMenuItemHelp.Index = 4;
			this.MainMenuItemHelp.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																							  this.MenuItemAbout,
																							  this.menuItemHelp});
			this.MainMenuItemHelp.Text = "Help";
			// 
			// MenuItemAbout
			// 
			this.MenuItemAbout.Index = 0;
			this.MenuItemAbout.Text = "About";
			this.MenuItemAbout.Visible = false;
			this.MenuItemAbout.Click += new System.EventHandler(this.MenuItemAbout_Click);
			// 
			// menuItemHelp
			// 
			this.menuItemHelp.Index = 1;
			this.menuItemHelp.Text = "Help";
			this.menuItemHelp.Click += new System.EventHandler(this.menuItemHelp_Click);
			// 
			// ToolBarButtons
			// 
			this.ToolBarButtons.Appearance = System.Windows.Forms.ToolBarAppearance.Flat;
			this.ToolBarButtons.Buttons.AddRange(new System.Windows.Forms.ToolBarButton[] {
																							  this.ToolBarButtonsSeparator1Button,
																							  this.ToolBarButtonsBackButton,
																							  this.ToolBarButtonsForwardButton,
																							  this.ToolBarButtonsStopButton,
																							  this.ToolBarButtonsRefreshButton,
																							  this.ToolBarButtonsHomeButton,
																							  this.ToolBarButtonsSearchButton,
																							  this.ToolBarButtonsPrintButton,
																							  this.ToolBarButtonsSeparator2Button,
																							  this.ToolBarButtonsSendButton,
																							  this.ToolBarButtonsFollowButton,
																							  this.ToolBarButtonsSettingsButton});
			this.ToolBarButtons.ButtonSize = new System.Drawing.Size(70, 40);
			this.ToolBarButtons.ContextMenu = this.contextMenuHiddenButtons;
			this.ToolBarButtons.DropDownArrows = true;
			this.ToolBarButtons.ImageList = this.ImageListToolbarButtons;
			this.ToolBarButtons.Location = new System.Drawing.Point(0, 0);
			this.ToolBarButtons.Name = "ToolBarButtons";
			this.ToolBarButtons.ShowToolTips = true;
			this.ToolBarButtons.Size = new System.Drawing.Size(792, 42);
			this.ToolBarButtons.TabIndex = 0;
			this.ToolBarButtons.Wrappable = false;
			this.ToolBarButtons.ButtonClick += new System.Windows.Forms.ToolBarButtonClickEventHandler(this.ToolBarButtons_ButtonClick);
			// 
			// ToolBarButtonsSeparator1Button
			// 
			this.ToolBarButtonsSeparator1Button.Name = "ToolBarButtonsSeparator1Button";
			this.ToolBarButtonsSeparator1Button.Style = System.Windows.Forms.ToolBarButtonStyle.Separator;
			// 
			// ToolBarButtonsBackButton
			// 
			this.ToolBarButtonsBackButton.ImageIndex = 0;
			this.ToolBarButtonsBackButton.Name = "ToolBarButtonsBackButton";
			this.ToolBarButtonsBackButton.Text = "Back";
			// 
			// ToolBarButtonsForwardButton
			// 
			this.ToolBarButtonsForwardButton.ImageIndex = 1;
			this.ToolBarButtonsForwardButton.Name = "ToolBarButtonsForwardButton";
			this.ToolBarButtonsForwardButton.Text = "Forward";
			// 
			// ToolBarButtonsStopButton
			// 
			this.ToolBarButtonsStopButton.ImageIndex = 2;
			this.ToolBarButtonsStopButton.Name = "ToolBarButtonsStopButton";
			this.ToolBarButtonsStopButton.Text = "Stop";
			// 
			// ToolBarButtonsRefreshButton
			// 
			this.ToolBarButtonsRefreshButton.ImageIndex = 3;
			this.ToolBarButtonsRefreshButton.Name = "ToolBarButtonsRefreshButton";
			this.ToolBarButtonsRefreshButton.Text = "Refresh";
			// 
			// ToolBarButtonsHomeButton
			// 
			this.ToolBarButtonsHomeButton.ImageIndex = 4;
			this.ToolBarButtonsHomeButton.Name = "ToolBarButtonsHomeButton";
			this.ToolBarButtonsHomeButton.Text = "Home";
			// 
			// ToolBarButtonsSearchButton
			// 
			this.ToolBarButtonsSearchButton.ImageIndex = 5;
			this.ToolBarButtonsSearchButton.Name = "ToolBarButtonsSearchButton";
			this.ToolBarButtonsSearchButton.Text = "Search";
			// 
			// ToolBarButtonsPrintButton
			// 
			this.ToolBarButtonsPrintButton.ImageIndex = 6;
			this.ToolBarButtonsPrintButton.Name = "ToolBarButtonsPrintButton";
			this.ToolBarButtonsPrintButton.Text = "Print";
			// 
			// ToolBarButtonsSeparator2Button
			// 
			this.ToolBarButtonsSeparator2Button.Name = "ToolBarButtonsSeparator2Button";
			this.ToolBarButtonsSeparator2Button.Style = System.Windows.Forms.ToolBarButtonStyle.Separator;
			// 
			// ToolBarButtonsSendButton
			// 
			this.ToolBarButtonsSendButton.ImageIndex = 7;
			this.ToolBarButtonsSendButton.Name = "ToolBarButtonsSendButton";
			this.ToolBarButtonsSendButton.Text = "Send";
			// 
			// ToolBarButtonsFollowButton
			// 
			this.ToolBarButtonsFollowButton.ImageIndex = 8;
			this.ToolBarButtonsFollowButton.Name = "ToolBarButtonsFollowButton";
			this.ToolBarButtonsFollowButton.Text = "Follow";
			// 
			// ToolBarButtonsSettingsButton
			// 
			this.ToolBarButtonsSettingsButton.ImageIndex = 9;
			this.ToolBarButtonsSettingsButton.Name = "ToolBarButtonsSettingsButton";
			this.ToolBarButtonsSettingsButton.Text = "Settings";
			// 
			// ImageListToolbarButtons
			// 
			this.ImageListToolbarButtons.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("ImageListToolbarButtons.ImageStream")));
			this.ImageListToolbarButtons.TransparentColor = System.Drawing.Color.Magenta;
			this.ImageListToolbarButtons.Images.SetKeyName(0, "");
			this.ImageListToolbarButtons.Images.SetKeyName(1, "");
			this.ImageListToolbarButtons.Images.SetKeyName(2, "");
			this.ImageListToolbarButtons.Images.SetKeyName(3, "");
			this.ImageListToolbarButtons.Images.SetKeyName(4, "");
			this.ImageListToolbarButtons.Images.SetKeyName(5, "");
			this.ImageListToolbarButtons.Images.SetKeyName(6, "");
			this.ImageListToolbarButtons.Images.SetKeyName(7, "");
			this.ImageListToolbarButtons.Images.SetKeyName(8, "");
			this.ImageListToolbarButtons.Images.SetKeyName(9, "");
			this.ImageListToolbarButtons.Images.SetKeyName(10, "");
			this.ImageListToolbarButtons.Images.SetKeyName(11, "");
			// 
			// ToolBarAddress
			// 
			this.ToolBarAddress.ButtonSize = new System.Drawing.Size(39, 25);
			this.ToolBarAddress.DropDownArrows = true;
			this.ToolBarAddress.Location = new System.Drawing.Point(0, 42);
			this.ToolBarAddress.Name = "ToolBarAddress";
			this.ToolBarAddress.ShowToolTips = true;
			this.ToolBarAddress.Size = new System.Drawing.Size(792, 31);
			this.ToolBarAddress.TabIndex = 1;
			// 
			// tabControlSessions
			// 
			this.tabControlSessions.Location = new System.Drawing.Point(0, 80);
			this.tabControlSessions.Name = "tabControlSessions";
			this.tabControlSessions.SelectedIndex = 0;
			this.tabControlSessions.Size = new System.Drawing.Size(793, 444);
			this.tabControlSessions.TabIndex = 2;
			this.tabControlSessions.TabIndexChanged += new System.EventHandler(this.tabControlSessions_TabIndexChanged);
			this.tabControlSessions.SelectedIndexChanged += new System.EventHandler(this.tabControlSessions_SelectedIndexChanged);
			// 
			// StatusBarBrowserFooter
			// 
			this.StatusBarBrowserFooter.Location = new System.Drawing.Point(0, 523);
			this.StatusBarBrowserFooter.Name = "StatusBarBrowserFooter";
			this.StatusBarBrowserFooter.Size = new System.Drawing.Size(792, 22);
			this.StatusBarBrowserFooter.TabIndex = 3;
			// 
			// LabelAddress
			// 
			this.LabelAddress.Location = new System.Drawing.Point(6, 52);
			this.LabelAddress.Name = "LabelAddress";
			this.LabelAddress.Size = new System.Drawing.Size(50, 16);
			this.LabelAddress.TabIndex = 4;
			this.LabelAddress.Text = "Address:";
			this.LabelAddress.TextAlign = System.Drawing.ContentAlignment.TopRight;
			// 
			// comboBoxAddress
			// 
			this.comboBoxAddress.ContextMenu = this.contextMenuPolicyList;
			this.comboBoxAddress.Location = new System.Drawing.Point(64, 50);
			this.comboBoxAddress.Name = "comboBoxAddress";
			this.comboBoxAddress.Size = new System.Drawing.Size(716, 21);
			this.comboBoxAddress.Sorted = true;
			this.comboBoxAddress.TabIndex = 5;
			this.comboBoxAddress.SelectionChangeCommitted += new System.EventHandler(this.comboBoxAddress_SelectionChangeCommitted);
			this.comboBoxAddress.SelectedIndexChanged += new System.EventHandler(this.comboBoxAddress_SelectedIndexChanged);
			this.comboBoxAddress.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.comboBoxAddress_KeyPress);
			this.comboBoxAddress.KeyUp += new System.Windows.Forms.KeyEventHandler(this.comboBoxAddress_KeyUp);
			this.comboBoxAddress.KeyDown += new System.Windows.Forms.KeyEventHandler(this.comboBoxAddress_KeyDown);
			this.comboBoxAddress.DropDown += new System.EventHandler(this.comboBoxAddress_DropDown);
			// 
			// contextMenuPolicyList
			// 
			this.contextMenuPolicyList.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																								   this.menuItemPolicyListBlocked,
																								   this.menuItemPolicyListAllowed});
			// 
			// menuItemPolicyListBlocked
			// 
			this.menuItemPolicyListBlocked.Index = 0;
			this.menuItemPolicyListBlocked.Text = "Add url to blocked list";
			this.menuItemPolicyListBlocked.Click += new System.EventHandler(this.menuItemPolicyListBlocked_Click);
			// 
			// menuItemPolicyListAllowed
			// 
			this.menuItemPolicyListAllowed.Index = 1;
			this.menuItemPolicyListAllowed.Text = "Add url to allowed list";
			this.menuItemPolicyListAllowed.Click += new System.EventHandler(this.menuItemPolicyListAllowed_Click);
			// 
			// buttonHiddenToolBarButtons
			// 
			this.buttonHiddenToolBarButtons.AccessibleRole = System.Windows.Forms.AccessibleRole.ToolBar;
			this.buttonHiddenToolBarButtons.Anchor = ((System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right));
			this.buttonHiddenToolBarButtons.Image = ((System.Drawing.Image)(resources.GetObject("buttonHiddenToolBarButtons.Image")));
			this.buttonHiddenToolBarButtons.Location = new System.Drawing.Point(775, 4);
			this.buttonHiddenToolBarButtons.Name = "buttonHiddenToolBarButtons";
			this.buttonHiddenToolBarButtons.Size = new System.Drawing.Size(16, 35);
			this.buttonHiddenToolBarButtons.TabIndex = 6;
			this.buttonHiddenToolBarButtons.TextAlign = System.Drawing.ContentAlignment.TopLeft;
			this.buttonHiddenToolBarButtons.Click += new System.EventHandler(this.contMenu_Click);
			// 
			// Form1
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(792, 545);
			this.Controls.Add(this.buttonHiddenToolBarButtons);
			this.Controls.Add(this.comboBoxAddress);
			this.Controls.Add(this.LabelAddress);
			this.Controls.Add(this.StatusBarBrowserFooter);
			this.Controls.Add(this.tabControlSessions);
			this.Controls.Add(this.ToolBarAddress);
			this.Controls.Add(this.ToolBarButtons);
			this.ForeColor = System.Drawing.Color.Black;
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.Menu = this.MainMenuBrowser;
			this.Name = "Form1";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Load += new System.EventHandler(this.Form1_Load);
			this.Shown += new System.EventHandler(this.Form1_Shown);
			this.MouseEnter += new System.EventHandler(this.Form1_MouseEnter);
			this.Closing += new System.ComponentModel.CancelEventHandler(this.Form1_Closing);
			this.Resize += new System.EventHandler(this.Form1_Resize);
			this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.Form1_KeyDown);
			this.ResumeLayout(false);
			this.PerformLayout();

			this.KeyPreview = true;
		}

		//============================== MY FUNCTIONS =============================================
		private void CloseBrowser()
		{
			// Can be reached from message handling that is not on the UI thread; in that case it
			// queues itself with BeginInvoke and returns without waiting for the close.
			if (InvokeRequired)
			{
				this.BeginInvoke(new delegateCloseBrowser(this.CloseBrowser));
				return;
			}
			WriteLog("CloseBrowser() calling this->Close()");
			// Closing the form raises Form1_Closing, which resets client settings and stops the
			// connection.
			this.Close();
		}
		
		/// <summary>
		/// Reloads the active session only if it has a current URL; before the reload it clears the
		/// session's navigation-tracking fields and stores the address text as the refresh URL.
		/// </summary>
		private void MenuItemRefresh_Click(System.Object sender, System.EventArgs e)
		{
			WriteLog("MenuItemRefresh_Click()");
			int i=0;
			for(i=0;i<sessionList.Count;i++)
			{
				// A session whose current URL is empty is skipped, so Refresh does nothing before
				// the first page has loaded.
				if( (((CSessionInformation)sessionList[i]).GetSessionName().CompareTo(activeSessionName) == 0) && 
					(((CSessionInformation)sessionList[i]).GetCurrentURL().Length > 0))
				{
					((CSessionInformation)sessionList[i]).SetBrowserEnabledState(true);
					((CSessionInformation)sessionList[i]).SetTopLevelDisp(null);
					((CSessionInformation)sessionList[i]).SetCurrentURL("");
					((CSessionInformation)sessionList[i]).SetFirstURLLocation("");
					((CSessionInformation)sessionList[i]).SetLocationURL("");
					((CSessionInformation)sessionList[i]).SetRefreshURL("");
					((CSessionInformation)sessionList[i]).SetCanAddFrame(true);
					((CSessionInformation)sessionList[i]).SetFirstURLLocation("");
					((CSessionInformation)sessionList[i]).SetRefreshURL(comboBoxAddress.Text);
					((CSessionInformation)sessionList[i]).GetBrowser().Refresh();
				}
			}
			GC.KeepAlive(this);

		}
		
		/// <summary>
		/// Looks up a resource string by key. Any exception, such as a null browserResourceManager
		/// before setLocalCulture has succeeded, is logged and gives "". A key missing from the
		/// resources comes back as GetString's null result, not "".
		/// </summary>
		private String getLocalizedTextFromArray(String refname)
		{
			String retval = null;
			Exception e = null;
			retval="";
			try
			{
				// Uses the thread's CurrentUICulture, which setLocalCulture sets, to pick the
				// resource set.
				retval=browserResourceManager.GetString(refname);
			}
			catch(Exception ex)
			{
				e = ex;
				WriteLog("getLocalizedTextFromArray Exception: " + e.ToString());
				retval="";
			}
			
			GC.KeepAlive(this);
			return retval;
		}
		
		/// <summary>
		/// Scans the process arguments in order and returns the text after "groupname=" in the
		/// first argument that contains it, matched without regard to case; "" when none does.
		/// Example: "/GroupName=Room1" gives "Room1".
		/// </summary>
		private String GetGroupNameFromCommandLine()
		{
			int i;
			String arg = null;
			String[] args = null;
			arg = null;

			args = System.Environment.GetCommandLineArgs();
			for(i=0;i < args.Length ;++i)
			{
				arg = args[i];
				int grind = arg.ToLowerInvariant().LastIndexOf("groupname=");
				if( grind < 0 )
					continue;
				// 10 is the length of "groupname=", so the substring starts just past the key.
				String retval = arg.Substring(grind + 10);
				GC.KeepAlive(this);
				return retval;
			}
			GC.KeepAlive(this);
			return "";
		}

		/// <summary>
		/// Same lookup as GetGroupNameFromCommandLine, but over str split on single spaces.
		/// Example: "a groupName=R2 b" gives "R2". Empty pieces from doubled spaces cannot hold the
		/// key and are skipped.
		/// </summary>
		private String GetGroupNameFromString(String str)
		{
			int i;
			String arg = null;
			String[] args = null;
			arg = null;

			char[] deli = new char[1];
			deli[0] = ' ';

			args = str.Split(deli);
			for(i=0;i < args.Length ;++i)
			{
				arg = args[i];
				int grind = arg.ToLowerInvariant().LastIndexOf("groupname=");
				if( grind < 0 )
					continue;
				String retval = arg.Substring(grind + 10);
				GC.KeepAlive(this);
				return retval;
			}
			GC.KeepAlive(this);
			return "";
		}
		
		/// <summary>
		/// Finds the first space-separated piece of str that contains "groupclients=" and splits
		/// the rest of that piece on commas; null when no piece has the key. Example:
		/// "groupclients=pc1,pc2" gives ["pc1","pc2"], and a trailing comma adds an empty last
		/// element.
		/// </summary>
		private Array GetClientsFromString(String str)
		{
			String arg;
			int i;
			char[] cArray;
			String[] args = null;

			arg = null;
			cArray = null;

			char[] deli = new char[1];
			deli[0] = ' ';
			
			args = str.Split(deli);
			for(i=0;i<args.Length;++i)
			{
				arg = args[i];
				int grind = arg.ToLowerInvariant().LastIndexOf("groupclients=");
				if(grind < 0)
					continue;
				// 13 is the length of "groupclients=".
				arg = arg.Substring(grind + 13);
				cArray = new char[1];
				cArray[0] = ',';
				String[] retval = arg.Split(cArray);
				GC.KeepAlive(this);
				return retval;
			}
			GC.KeepAlive(this);
			return null;
		}

		/// <summary>
		/// Same parsing as GetClientsFromString, applied to the process arguments instead of a
		/// string.
		/// </summary>
		private Array GetClientsFromCommandLine()
		{
			String arg;
			int i;
			char[] cArray;
			String[] args = null;
			
			arg = null;
			cArray = null;
			
			args = System.Environment.GetCommandLineArgs();
			for(i=0;i<args.Length;++i)
			{
				arg = args[i];
				int grind = arg.ToLowerInvariant().LastIndexOf("groupclients=");
				if(grind < 0)
					continue;
				arg = arg.Substring(grind + 13);
				cArray = new char[1];
				cArray[0] = ',';
				String[] retval =  arg.Split(cArray);
				GC.KeepAlive(this);
				return retval;
			}
			GC.KeepAlive(this);
			return null;
		}
		
		/// <summary>
		/// Startup sequence. It resets the fields, creates the helper and dialog objects, reads the
		/// culture from the registry, and localizes captions only when the resource set has a
		/// non-empty "TextAddress". It then builds the Favorites menu and loads typed URLs into the
		/// address drop-down.
		/// </summary>
		private void Form1_Load(System.Object sender, System.EventArgs e)
		{
			Boolean blocale = true;
			String TmpCulture = null;
			WriteLog("Form1_Load");
			InitialiseMemberVariables();
			browserTool = new CBrowserTool();

			resourceName = "StudyLocalization";
			TmpCulture = null;
			// Returns "en" whenever the registry value cannot be read.
			TmpCulture = LoadLanguageFromRegistry();
			sessionList = new ArrayList();
			settingsForm = new FormSettings();
			sessionCount = 0;
			activeSessionName = "";
			sessionTabChanged = false;
			aboutForm = new FormAbout();
			// settingsForm and aboutForm already exist here; LocalisateUITexts writes captions
			// into settingsForm and would fail on a null form.
			if (setLocalCulture(TmpCulture) == blocale)
				LocalisateUITexts();
			
			// Runs after localization so the organize item picks up its localized caption.
			PopulateFavoriteMenuItems();
			activateSession = false;
			LoadTypedUrlsToDataTable();
			// The address box is still empty at this point, so FilterComboBox adds every typed URL
			// row.
			FilterComboBox("");
			cursorPressed = false;
		}
		
		/// <summary>
		/// Puts every field that Form1_Load depends on back to null or false; Form1_Load then
		/// builds them again.
		/// </summary>
		private void InitialiseMemberVariables()
		{
			resourceName = null;
			browserResourceManager = null;
			sessionList = null;
			activeSessionName = null;
			activateSession = false;
			settingsForm = null;
			aboutForm = null;
			browserTool = null;
			lostToolBarButtons = null;
			sessionTabChanged = false;
			urlDataTable = null;
			cursorPressed = false;
		}
		
		/// <summary>
		/// Handed to each session so it can ask which session name is active.
		/// </summary>
		private String RequestActiveSessionName_EventHandler()
		{
			return activeSessionName;
		}
		
		/// <summary>
		/// Handed to each session so it can ask how many sessions the form has counted.
		/// </summary>
		private int RequestSessionCount_EventHandler()
		{
			WriteLog("RequestSessionCount_EventHandler()");
			return sessionCount;
		}
		
		/// <summary>
		/// Copies resource strings onto menus, toolbar texts, tooltips, the address label, the
		/// settings dialog and the policy menu. One try block covers every assignment, so an
		/// exception stops at that point and leaves the remaining captions as they were.
		/// </summary>
		public void LocalisateUITexts()
		{
			Exception e = null;
			try
			{
				WriteLog("LocalisateUITexts() started");
				//Browser controls localisation
				//Main menu localisation
				MainMenuItemFile.Text = getLocalizedTextFromArray("MenuFile");
				MenuItemOpenFile.Text =	getLocalizedTextFromArray("MenuFileMenuOpen");
				MenuItemPrint.Text = getLocalizedTextFromArray("MenuFileMenuPrint");
				MenuItemClose.Text = getLocalizedTextFromArray("MenuFileMenuClose");
				MainMenuItemView.Text = getLocalizedTextFromArray("MenuView");
				MenuItemToolbar.Text = getLocalizedTextFromArray("MenuViewMenuToolBar");
				MenuItemStatusbar.Text = getLocalizedTextFromArray("MenuViewMenuStatusBar");
				MenuItemRefresh.Text = getLocalizedTextFromArray("MenuViewMenuRefresh");
				MenuItemStop.Text = getLocalizedTextFromArray("MenuViewMenuStop");
				MainMenuItemGo.Text	= getLocalizedTextFromArray("MenuGo");
				MenuItemBack.Text = getLocalizedTextFromArray("MenuGoBack");
				MenuItemForward.Text = getLocalizedTextFromArray("MenuGoForward");
				MenuItemHome.Text = getLocalizedTextFromArray("MenuGoHome");
				MenuItemSearch.Text = getLocalizedTextFromArray("MenuGoSearch");
				MainMenuItemFavorites.Text	= getLocalizedTextFromArray("MenuFavorites");
				MainMenuItemHelp.Text = getLocalizedTextFromArray("MenuHelp");
				menuItemHelp.Text = getLocalizedTextFromArray("MenuHelpHelp");
				//Main toolbar buttons localisation
				//Button texts
				ToolBarButtonsBackButton.Text =	getLocalizedTextFromArray("ButtonBack");
				ToolBarButtonsForwardButton.Text= getLocalizedTextFromArray("ButtonForward");
				ToolBarButtonsStopButton.Text= getLocalizedTextFromArray("ButtonStop");
				ToolBarButtonsRefreshButton.Text= getLocalizedTextFromArray("ButtonRefresh");
				ToolBarButtonsHomeButton.Text = getLocalizedTextFromArray("ButtonHome");
				ToolBarButtonsSearchButton.Text = getLocalizedTextFromArray("ButtonSearch");
				ToolBarButtonsPrintButton.Text = getLocalizedTextFromArray("ButtonPrint");
				ToolBarButtonsSendButton.Text = getLocalizedTextFromArray("ButtonSend");
				ToolBarButtonsFollowButton.Text = getLocalizedTextFromArray("ButtonFollow");
				ToolBarButtonsSettingsButton.Text = getLocalizedTextFromArray("ButtonSettings");
		
				//ToolTips
				ToolBarButtonsBackButton.ToolTipText = getLocalizedTextFromArray("ButtonTipBack");
				ToolBarButtonsForwardButton.ToolTipText = getLocalizedTextFromArray("ButtonTipForward");
				ToolBarButtonsStopButton.ToolTipText = getLocalizedTextFromArray("ButtonTipStop");
				ToolBarButtonsRefreshButton.ToolTipText= getLocalizedTextFromArray("ButtonTipRefresh");
				ToolBarButtonsHomeButton.ToolTipText= getLocalizedTextFromArray("ButtonTipHome");
				ToolBarButtonsSearchButton.ToolTipText= getLocalizedTextFromArray("ButtonTipSearch");
				ToolBarButtonsPrintButton.ToolTipText= getLocalizedTextFromArray("ButtonTipPrint");
				ToolBarButtonsSendButton.ToolTipText= getLocalizedTextFromArray("ButtonTipSend");
				ToolBarButtonsFollowButton.ToolTipText= getLocalizedTextFromArray("ButtonTipFollow");
				ToolBarButtonsSettingsButton.ToolTipText= getLocalizedTextFromArray("ButtonTipSettings");
		
				//Address label in address toolbar
				LabelAddress.Text = getLocalizedTextFromArray("TextAddress");
			
				//FormSettings localisation
				settingsForm.Text = getLocalizedTextFromArray("TextSettingsFormCaption");
				settingsForm.groupBoxPopUp.Text = getLocalizedTextFromArray("TextPopUpPolicy");
				settingsForm.checkBoxPopUp.Text = getLocalizedTextFromArray("TextBlockPopUpWindows");
				settingsForm.groupBoxToolBar.Text = getLocalizedTextFromArray("TextStudentToolBar");
				settingsForm.checkBoxToolbar.Text = getLocalizedTextFromArray("TextShow");
				settingsForm.groupBoxSuppressError.Text = getLocalizedTextFromArray("TextSuppressError");
				settingsForm.checkBoxSuppressError.Text = getLocalizedTextFromArray("MENU_STUDAPP_HIDE");
				settingsForm.buttonSave.Text = getLocalizedTextFromArray("ButtonTextSave");
				settingsForm.buttonClose.Text = getLocalizedTextFromArray ("ButtonTextClose");
				menuItemPolicyListBlocked.Text = getLocalizedTextFromArray("TextMenuItemAddToBlock");
				menuItemPolicyListAllowed.Text = getLocalizedTextFromArray("TextMenuItemAddToAllowed");
			}
			catch(Exception ex)
			{
				e = ex;
				WriteLog("LocalisateUITexts Exception: " + e.ToString());
			}
			GC.KeepAlive(this);
		}
		
		/// <summary>
		/// Sets the current thread's UI culture, then loads file-based resources named resourceName
		/// from the current directory. Returns true only when "TextAddress" resolves to a non-empty
		/// string. An invalid culture name throws in the CultureInfo constructor and gives false.
		/// </summary>
		public Boolean setLocalCulture(string cult)
		{
			bool retval;
			Exception e = null;
			retval = false;
			try
			{
				Thread.CurrentThread.CurrentUICulture=new CultureInfo(cult);
				// A file-based manager looks for files such as "StudyLocalization.resources" and
				// "StudyLocalization.de.resources" in the given directory, matching the culture
				// just set.
				browserResourceManager = ResourceManager.CreateFileBasedResourceManager(resourceName, System.IO.Directory.GetCurrentDirectory(), null);
				// If the key is missing, GetString returns null, CompareTo throws, and the catch
				// also returns false.
				if (browserResourceManager.GetString("TextAddress").CompareTo("") == 0)
					retval = false;
				else
					retval = true;
			}
			catch(Exception ex)
			{
				e = ex;
				WriteLog("setLocalCulture Exception: " + e.ToString());
				retval = false;
			}
			
			GC.KeepAlive(this);
			return retval;
		}
		
		/// <summary>
		/// Rebuilds the Favorites menu from scratch: the organize item first, then one submenu per
		/// folder (recursively) and one item per .url file in the favorites folder. Called at load
		/// and again after the organize dialog closes.
		/// </summary>
		private void PopulateFavoriteMenuItems()
		{
			MenuItem menuItemOrganize = null;
			String strTemp = null;
			MainMenuItemFavorites.MenuItems.Clear();		
			menuItemOrganize = new MenuItem();
			
			strTemp = "";
			strTemp=getLocalizedTextFromArray("TextMenuItemOrganizeFavorites");
			if(strTemp.Length > 0)
			{
				menuItemOrganize.Text = strTemp;
			}
			else
			{
				// English fallback when no localized caption is found.
				menuItemOrganize.Text = "ORGANISE FAVORITES";
			}
			menuItemOrganize.Click += new EventHandler(this.favoritesMenuOrganize_Click);
			MainMenuItemFavorites.MenuItems.Add(menuItemOrganize);
			// Folders are added before files, so at each level the folder submenus come ahead of
			// the bookmarks.
			UpdateDirectory(Module1.GetFavoritesFolder(),null);
			UpdateFiles(Module1.GetFavoritesFolder(),null);			
			GC.KeepAlive(this);
		}

		/// <summary>
		/// Reads the "Culture" value under the shared registry root plus "\Browser Control" in
		/// HKCU. If the key is missing, OpenSubKey returns null and GetValue throws; a non-string
		/// value fails the cast. Both cases end in the catch and return "en", as a missing value
		/// does.
		/// </summary>
		private String LoadLanguageFromRegistry()
		{
			String TmpCulture = null;
			RegistryKey regKey = null;
			RegistryKey regKeySoftware = null;
			try
			{
				regKeySoftware = Registry.CurrentUser;
				regKey = regKeySoftware.OpenSubKey(CMCCommon.CMCCommonDefs.GetSharedComponentsRegistryRoot() + "\\Browser Control");
				TmpCulture = (String)regKey.GetValue("Culture");
				if (TmpCulture == null)
				{
					TmpCulture = "en";
				}
				WriteLog("LoadLanguageFromRegistry LanguageInfo: " + TmpCulture);
			}
			catch(Exception e){
				WriteLog("LoadLanguageFromRegistry Exception: " + e.ToString());
				TmpCulture = "en";
			}
			finally
			{
				if (regKey != null)
					regKey.Close();
				if (regKeySoftware != null)
					regKeySoftware.Close();
			}
			
			GC.KeepAlive(this);
			return TmpCulture;
		}
		
		
		/// <summary>
		/// Linear search for an entry whose classroom and session objects both match with Equals;
		/// the search stops at the first hit.
		/// </summary>
		private Boolean SessionExists(Object aClassroom,Object aSession)
		{
			int i;
			Boolean retval=false;
			for(i=0;i<sessionList.Count;i++)
			{
				if(((CSessionInformation)sessionList[i]).GetClassroomObject().Equals(aClassroom) && ((CSessionInformation)sessionList[i]).GetSessionObject().Equals(aSession))
				{
				    retval=true;
				    break;
				}				
			}
			GC.KeepAlive(this);
			return retval;
		}
		
		/// <summary>
		/// True only when a matching session exists and has its follow policy set; checks existence
		/// first, then walks the list again to read the policy.
		/// </summary>
		private Boolean GetSessionFollowPolicy(Object aClassroom,Object aSession)
		{
			Boolean trueValue = true;
			Boolean retval = false;
			WriteLog("GetSessionFollowPolicy start " + aClassroom + aSession);
			if(SessionExists(aClassroom,aSession) == trueValue)
			{
				int i;
				for(i=0;i<sessionList.Count;i++)
				{
					if( ((CSessionInformation)sessionList[i]).GetClassroomObject().Equals(aClassroom) 
						&& ((CSessionInformation)sessionList[i]).GetSessionObject().Equals(aSession) 
						&& ((CSessionInformation)sessionList[i]).GetFollowPolicy() == trueValue)
					{
						WriteLog("GetSessionFollowPolicy::FollowPolicy is true for session:  " + aClassroom + aSession);
						retval=true;
						GC.KeepAlive(this);
						return retval;
					}
				}
				GC.KeepAlive(this);
				return retval;		
			}
			else
			{
				return retval;
			}
		}
		
		/// <summary>
		/// Logs one line under the "Teacherbrowser" source as a single-element array; sessions also
		/// reach this method through WriteLog_Event.
		/// </summary>
		private void WriteLog(String aLogLine)
		{
			String[] args=new String[1];
			args[0]=aLogLine;
			Logger.LoggerClient.Log.LogInformation("Teacherbrowser",args);
			GC.KeepAlive(this);
		}

		private void SendElementToSession_Event(String sessionName,String url) 
		{
			CCommandList commandList = new CCommandList();
			commandList.AddCommand("CLEARFRAMES=1");
			String fname = "_MyMainFrame_"; //always _MyMainFrame_
			String furl = url;
			String fpost = "";
			String fheader = "";
			commandList.AddCommand("CREATEFRAME",fname+"|"+furl+"|"+fpost+"|"+fheader);
			commandList.AddCommand("LOADFRAMES=1");
			CSessionInformation session = null;
			// If sessionName is "ALL", GetSessionObject matches the entry whose classroom equals
			// its session object, not the name.
			session = GetSessionObject(sessionName);
			if(session != null)
			{
				SendCommandListToSession(commandList,session.GetClassroomObject(),session.GetSessionObject());
			}
			commandList.Dispose();
			GC.KeepAlive(this);
		}

		/// <summary>
		/// Sends the same three commands once to the entry returned by GetSessionObject("ALL") if
		/// there is one; otherwise it sends once to each entry in sessionList.
		/// </summary>
		private void SendElementToAll_Event(String url)
		{
			CCommandList commandList = new CCommandList();
			commandList.AddCommand("CLEARFRAMES=1");
			String fname = "_MyMainFrame_"; //always _MyMainFrame_
			String furl = url;
			String fpost = "";
			String fheader = "";
			commandList.AddCommand("CREATEFRAME",fname+"|"+furl+"|"+fpost+"|"+fheader);
			commandList.AddCommand("LOADFRAMES=1");
			var sessionAll = GetSessionObject("ALL");
			if (sessionAll != null)
			{
				SendCommandListToSession(commandList, sessionAll.GetClassroomObject(), sessionAll.GetSessionObject());
			}
			else
			{
				CSessionInformation session;
				for (int i=0; i<sessionList.Count; ++i)
				{
					session = GetSessionObject(i);
					SendCommandListToSession(commandList,session.GetClassroomObject(),session.GetSessionObject());
				}
			}
			commandList.Dispose();
			GC.KeepAlive(this);
		}

		/// <summary>
		/// Runs when a create message arrives. It creates the session on the UI thread and, on
		/// success, hooks its events, counts it, makes it active and rebuilds the tabs. Then any
		/// session flagged to go home navigates there once.
		/// </summary>
		private void CreateNewSession(Object classroom,Object destination,String name)
		{
			Boolean activeButtonState = true;
			int j;
			Object[] createSessionInvokeParams = new object[3];
			CreateSessionDelegate cSessionDelegate = null;
			// Makes the tab-selection handler ignore the SelectedIndexChanged that UpdateSessions
			// raises while rebuilding.
			activateSession=true;
			cSessionDelegate = new CreateSessionDelegate(this.CreateSession);
			createSessionInvokeParams[0] = name;
			createSessionInvokeParams[1] = classroom;
			createSessionInvokeParams[2] = destination;
				
			// CreateSession returns 0 on success, 2 for a duplicate and -1 on error; only "0"
			// counts as success, so a duplicate is logged as a failure too.
			if(this.Invoke(cSessionDelegate,createSessionInvokeParams).ToString().CompareTo("0") != 0)
			{
				WriteLog("Session creation failed");
			}
			else
			{
				// The new entry was appended to sessionList, so passing sessionCount as its index
				// works only while sessionCount equals the number of entries before this add.
				HookSessionEvents(sessionCount);
				WriteLog("Session "+name+" created and hooked succesfully");
				++(sessionCount);
				WriteLog("Session Count: " + sessionCount.ToString());
				// Marks the new session active; UpdateSessions below selects its tab and copies
				// its state onto the toolbar.
				activeSessionName = name;
				UpdateSessionsDelegate updateSessionsDelegate = null;
				updateSessionsDelegate = new UpdateSessionsDelegate(UpdateSessions);
				this.Invoke(updateSessionsDelegate);

				// Sessions with the go-home flag navigate home once here, and the flag is cleared
				// so they do not go again on the next create.
				for(j=0;j<sessionList.Count;j++)
				{
					if(((CSessionInformation)(sessionList[j])).GetGoHomeState() == activeButtonState)
					{
						((CSessionInformation)sessionList[j]).GoHome();
						((CSessionInformation)sessionList[j]).SetGoHomeState(false);
					}
				}
			}
			GC.KeepAlive(this);
		}

		/// <summary>
		/// Entry point for data from ExtAppReceiver, run under a lock on the form. Message id 0 is
		/// ignored, 1 deletes a session, and 3 creates one from a serialized Hashtable. Any other
		/// id is read as a list of commands: first by binary deserialization into an ArrayList,
		/// otherwise as UTF-8 text split on "_|_". SETBROWSERFOLLOWSTOP and SETTINGREQUEST are then
		/// acted on.
		/// </summary>
		public void ExtReceiveMessage(byte[] bData, int length, int msgid, Object classroom, Object destination)
		{
			System.Diagnostics.Debug.WriteLine("XRDOnReceived()");
			// Entered before the try so that the finally block, which exits the lock, also runs on
			// the early returns below.
			Monitor.Enter(this);
			try
			{
				int i;
				short j;
				String str="";
				String tmpStr="";
				String cmcCommand="";
				String cmcValue="";
				ArrayList tmpList = new ArrayList();
				
				if(msgid == 0)			//teacher->connect->onreceived
					return;

				if(msgid == 1)			//teacher->disconnect->onreceived
				{
					// Makes the tab handler ignore the SelectedIndexChanged raised when
					// DeleteSession removes the tab.
					activateSession=true;
					DeleteSessionDelegate cSessionDelegate = null;
					Object[] invokeParams = new object[2];
					cSessionDelegate=new DeleteSessionDelegate(this.DeleteSession);
					invokeParams[0]=classroom;
					invokeParams[1]=destination;
					// DeleteSession returns 0 whenever its loops finish without throwing, whether
					// or not an entry was removed, and the count drops in that case as well.
					if(this.Invoke(cSessionDelegate,invokeParams).ToString().CompareTo("0") != 0)
					{
						WriteLog("Session deletion failed");
					}
					else
					{
						WriteLog("Session: " + destination.ToString() +  " removed and unhooked succesfully");
						--(sessionCount);
					}
					WriteLog("Session Count: " + sessionCount.ToString());
					// When the count reaches zero or below the window closes; otherwise the
					// remaining tabs are rebuilt and reselected.
					if(sessionCount <= 0)
					{
						WriteLog("Session count <= 0, closing browser");
						CloseBrowser();
					}
					else
					{
						UpdateSessionsDelegate updateSessionsDelegate = null;
						updateSessionsDelegate = new UpdateSessionsDelegate(UpdateSessions);
						this.Invoke(updateSessionsDelegate);
					}
					return;
				}

				if(msgid == 3)			//teacher->connect->create addcommandhandler
				{
					//Browserproperties
					Hashtable settings = null;
					BinaryFormatter iStream = new BinaryFormatter();
					MemoryStream bInputStream = new MemoryStream(bData);
					// A SerializationBinder decides which types Deserialize may create; the same
					// binder is set for the command-list path below.
					iStream.Binder = new ClassroomMessageBinder();
					settings = iStream.Deserialize(bInputStream) as Hashtable;
					if(settings != null)
					{
						String sname = null;
						// The session name comes from the CMC_BROWSER_PROP_SESSION_NAME entry; a
						// missing or non-string entry creates nothing.
						sname = (settings[CMCCommon.CMCCommonDefs.CMC_BROWSER_PROP_SESSION_NAME]) as String;
						if(sname != null)
						{
							CreateNewSession(classroom,destination,sname);
						}
					}
					return;
				}
				
				//Deserialisation of the received object.
				MemoryStream memStream = new MemoryStream(bData);
				BinaryFormatter binFormatter = new BinaryFormatter();
				binFormatter.Binder = new ClassroomMessageBinder();
				// Text messages are decoded as UTF-8.
				Encoding unicodeEncoding = Encoding.UTF8;
				str="";
				tmpStr="";
				cmcCommand="";
				cmcValue="";
				tmpList = new ArrayList();
				ArrayList tmpList2 = new ArrayList();
				ArrayList deserialisedList = null;
				CCommandList commandList = null;

				try
				{
					Object tmpObject = null;
					commandList = new CCommandList();
					tmpObject = binFormatter.Deserialize(memStream);
					// The "as" cast gives null for anything that is not an ArrayList.
					deserialisedList = tmpObject as ArrayList;
					commandList.AddCommandList(deserialisedList);
					WriteLog("XRDOnReceived: Received data is serialised.");
					tmpList = commandList.GetCommandList();
				}
				catch(System.Runtime.Serialization.SerializationException e)
				{
					//Received data is not serialised, or holds a type that the classroom does not send
					WriteLog("XRDOnReceived: Received data is not serialised. Exception: " + e.ToString());
					// Text fallback: the bytes are decoded, passed through
					// browserTool.AddScandicLetters, then split on the three-character delimiter
					// "_|_".
					str = unicodeEncoding.GetString(bData);
					//Add scandic letters to this string
					str = browserTool.AddScandicLetters(str);
					if(str.Length>0)
					{
						for(j=0; j<str.Length; j++)
						{
							tmpStr=tmpStr+str.Substring(j,1);
							//if "_|_" delimited string is found
							if (j>1 && str.Substring(j,1).CompareTo("_")==0 && str.Substring(j-1,1).CompareTo("|")==0 && str.Substring(j-2,1).CompareTo("_")==0)
							{
								tmpList.Add(tmpStr.Substring(0,tmpStr.Length-3).Trim()); //cut delimiter
								tmpStr="";
							}
						}
						if(tmpStr.Length > 0)
						{
							tmpList.Add(tmpStr.Trim());
						}
					}
				}

				if(tmpList.Count > 0)
				{
					for(i=0;i<tmpList.Count;i++)
					{
						WriteLog("OnReceived msgArray items: " + tmpList[i].ToString());
					}
					//parse all CMC codes from messages
					for(j=0;j<tmpList.Count;j++)
					{
						// Splits at the first '=': "SETBROWSERFOLLOWSTOP=ALL" gives the command
						// "SETBROWSERFOLLOWSTOP" and the value "ALL".
						cmcCommand=ParseCMCCommand(tmpList[j].ToString());
						cmcValue=ParseCMCValue(tmpList[j].ToString());
						if(cmcCommand.CompareTo("SETBROWSERFOLLOWSTOP") == 0)
						{
							//FollowSTOP only comes when the active session clicks stop
							for(i=0;i<sessionList.Count;i++)
							{
								// The value names the session whose follow mode is being released,
								// matched by session name.
								if(((CSessionInformation)sessionList[i]).GetSessionName().CompareTo(cmcValue) == 0)
								{
									// Value "ALL": the follow policy is cleared on every entry,
									// then settings and follow mode are pushed for the ALL entry
									// and the toolbar is refreshed.
									if(cmcValue.CompareTo("ALL") == 0)
									{
										for(int k=0;k<sessionList.Count;k++)
										{
											//session followpolicy is set to false
											//every client accepts navigations
											(sessionList[k] as CSessionInformation).SetFollowPolicy(false);
										}
										UpdateSessionSettings(((CSessionInformation)sessionList[i]).GetClassroomObject(), ((CSessionInformation)sessionList[i]).GetSessionObject());
										UpdateSessionFollowPolicy(((CSessionInformation)sessionList[i]).GetClassroomObject(), ((CSessionInformation)sessionList[i]).GetSessionObject());
										UpdateToolbarAndMenuItems();
									}
									else
									{
										(sessionList[i] as CSessionInformation).SetFollowPolicy(false);
										UpdateToolbarAndMenuItems();
										// For a named session, settings and follow mode for that
										// session are pushed only if an entry whose classroom
										// equals its session object (the ALL-style entry) is not
										// following; break sends them at most once.
										for(int k=0;k<sessionList.Count;k++)
										{
											if(((CSessionInformation)sessionList[k]).GetClassroomObject().Equals(((CSessionInformation)sessionList[k]).GetSessionObject()) &&
												((CSessionInformation)sessionList[k]).GetFollowPolicy() == false)
											{
												UpdateSessionSettings(((CSessionInformation)sessionList[i]).GetClassroomObject(), ((CSessionInformation)sessionList[i]).GetSessionObject());
												UpdateSessionFollowPolicy(((CSessionInformation)sessionList[i]).GetClassroomObject(), ((CSessionInformation)sessionList[i]).GetSessionObject());
												break;
											}
										}			
									}
								}
							}
						}
						else if(cmcCommand.CompareTo("SETTINGREQUEST") == 0)
						{
							// A client asks for its settings; destination is passed as both the
							// user and the session to look up.
							UpdateSettingsToSingleClient(classroom, destination, destination);
						}
					}
				}
			}
			catch(Exception e)
			{
				// Any failure is shown and logged; the lock is still released in finally.
				MessageBox.Show(e.ToString(),"System exception");
				WriteLog("ReceiveMessage Exception: " + e.ToString());
			}
			finally
			{
				Monitor.Exit(this);
			}
		}


		/// <summary>
		/// Sends one text command to one user. It appends the "_|_" delimiter that the text parser
		/// in ExtReceiveMessage splits on, runs browserTool.RemoveScandicLetters, and encodes as
		/// ASCII, which turns characters outside 0–127 into '?'. A null classroom or user shows a
		/// message box and sends nothing.
		/// </summary>
		private void SendCommandToSingleClient(Object classroom, Object user, String aMessage)
		{
			aMessage = aMessage + "_|_";
			aMessage = browserTool.RemoveScandicLetters(aMessage);
			WriteLog("SendCommandToSingleClient: " + aMessage);

			if(classroom != null && user != null)
			{
				cmcConnection.PassData(Encoding.ASCII.GetBytes(aMessage),14,classroom,user);
			}
			else
			{
				MessageBox.Show("CMC connection not ready."); 
			}
			GC.KeepAlive(this);
		}
		
		
		/// <summary>
		/// Builds the settings that one user should get and sends them. Three cases: the ALL-style
		/// entry is following, the user's session is following, or it is not. An unknown session
		/// gets popups allowed and the toolbar shown. Exceptions are shown and logged.
		/// </summary>
		public void UpdateSettingsToSingleClient(Object aClassroom,Object aUser,Object aSession)
		{
			Boolean trueValue = true;
			CCommandList commandList = null;
			commandList=null;
			int i;
			int j;
			String resname = "";
			String frurl = "";
			String frpos = "";
			String frhdr = "";
			try
			{
				commandList = new CCommandList();
				resname = "";
				frurl = "";
				frpos = "";
				frhdr = "";
				// Passing aClassroom twice looks up the entry whose session object equals the
				// classroom, the same entry GetSessionObject("ALL") finds.
				if(GetSessionFollowPolicy(aClassroom,aClassroom) == trueValue)
				{				
					WriteLog("UpdateSettingsToSingleClient::FollowPolicy true to session " + aClassroom + aClassroom); 
					// In follow mode the client gets popups blocked, no toolbar and follow mode
					// on, then the frame list of the followed session.
					commandList.AddCommand("SETBLOCKPOPUP=1"); 	//always block popup window	
					commandList.AddCommand("SETSHOWTOOLBAR=0"); 	//no toolbar
					commandList.AddCommand("SETFOLLOWMODE=1");//"session is in follow mode"
					commandList.AddCommand("CLEARFRAMES=1");
					int fi=0;
					// fi is the entry whose session object equals the classroom; it stays 0 when
					// none matches.
					for(i=0;i<sessionList.Count;i++)
					{
						if(GetSessionObject(i).GetSessionObject().Equals(aClassroom))
						{
							fi=i;
							break;
						}
					}
					for(i=0;i<GetSessionObject(fi).GetFrameList().Count();i++)
					{
						resname = (((CSessionInformation)GetSessionObject(fi)).GetFrameList()).GetFrameName(i);
						frurl = (((CSessionInformation)GetSessionObject(fi)).GetFrameList()).GetFrameURL(i);
						frpos = (((CSessionInformation)GetSessionObject(fi)).GetFrameList()).GetFramePostData(i);
						frhdr = (((CSessionInformation)GetSessionObject(fi)).GetFrameList()).GetFrameHeader(i);
						commandList.AddCommand("CREATEFRAME",resname+"|"+frurl+"|"+frpos+"|"+frhdr);
						resname = "";
						frurl = "";
						frpos = "";
						frhdr = "";
					}
					commandList.AddCommand("LOADFRAMES=1");
					SendCommandListToSingleClient(aClassroom,aUser,commandList);
					commandList.Dispose();
				}
				else
				{
					WriteLog("UpdateSettingsToSingleClient::Session ALL is not in follow mode. Session to look for: " + aSession);
					if(SessionExists(aClassroom, aSession) == trueValue)
					{
						WriteLog("UpdateSettingsToSingleClient:: session exists " + aClassroom + aSession); 
						for(j=0;j<sessionList.Count;j++)
						{
							//find right session
							if(((CSessionInformation)sessionList[j]).GetClassroomObject().Equals(aClassroom) && ((CSessionInformation)sessionList[j]).GetSessionObject().Equals(aSession))
							{
								// Only the entry matching both classroom and session is
								// considered; its own follow policy chooses between the two
								// command sets.
								if(((CSessionInformation)sessionList[j]).GetFollowPolicy() == trueValue)
								{
									WriteLog("UpdateSettingsToSingleClient:: session is in follow mode, session: " + ((CSessionInformation)sessionList[j]).GetSessionName());
									commandList.AddCommand("SETBLOCKPOPUP=1"); //always block popup window
									commandList.AddCommand("SETSHOWTOOLBAR=0"); //no toolbar
									commandList.AddCommand("SETFOLLOWMODE=1");//"session is in follow mode"
									commandList.AddCommand("CLEARFRAMES=1");
									for(i=0;i<((CSessionInformation)sessionList[j]).GetFrameList().Count();i++)
									{
										resname = (((CSessionInformation)sessionList[j]).GetFrameList()).GetFrameName(i);
										frurl = (((CSessionInformation)sessionList[j]).GetFrameList()).GetFrameURL(i);
										frpos = (((CSessionInformation)sessionList[j]).GetFrameList()).GetFramePostData(i);
										frhdr = (((CSessionInformation)sessionList[j]).GetFrameList()).GetFrameHeader(i);
										commandList.AddCommand("CREATEFRAME",resname+"|"+frurl+"|"+frpos+"|"+frhdr);
										resname = "";
										frurl = "";
										frpos = "";
										frhdr = "";
									}
									commandList.AddCommand("LOADFRAMES=1");
									SendCommandListToSingleClient(aClassroom,aUser,commandList);
									commandList.Dispose();
									commandList=null;
								}
								else
								{
									WriteLog("UpdateSettingsToSingleClient:: session is not in follow mode, session: " + ((CSessionInformation)sessionList[j]).GetSessionName());
									// Outside follow mode, the popup and toolbar commands mirror
									// the session's stored settings as 1 or 0.
									if(((CSessionInformation)sessionList[j]).GetDenyPopUpWindow() == trueValue)
									{
										WriteLog("UpdateSettingsToSingleClient::DenyPopUpWindow is true to session " + ((CSessionInformation)sessionList[j]).GetSessionName()); 
										commandList.AddCommand("SETBLOCKPOPUP=1"); //block popup window
									}
									else
									{
										WriteLog("UpdateSettingsToSingleClient::DenyPopUpWindow is false to session " + ((CSessionInformation)sessionList[j]).GetSessionName()); 
										commandList.AddCommand("SETBLOCKPOPUP=0"); //accept popup window	
									}
									
									if(((CSessionInformation)sessionList[j]).GetShowToolBar() == trueValue)
									{
										WriteLog("UpdateSettingsToSingleClient::ShowToolBar is true to session " + ((CSessionInformation)sessionList[j]).GetSessionName()); 
										commandList.AddCommand("SETSHOWTOOLBAR=1"); //show toolbar
									}
									else
									{
										WriteLog("UpdateSettingsToSingleClient::ShowToolBar is false to session " + ((CSessionInformation)sessionList[j]).GetSessionName()); 
										commandList.AddCommand("SETSHOWTOOLBAR=0"); //no toolbar	
									}
									commandList.AddCommand("ADDTOALLOWEDLIST="+comboBoxAddress.Text+"||"+activeSessionName);

									SendCommandListToSingleClient(aClassroom,aUser,commandList);
									commandList.Dispose();
									commandList=null;
								}
							}
						}
					}
					else
					{
						WriteLog("UpdateSettingsToSingleClient:: session  doesnt exists " + aSession); 
						// Fallback for a session that is not in the list: popups allowed and
						// toolbar shown.
						commandList.AddCommand("SETBLOCKPOPUP=0"); //accept popup window	
						commandList.AddCommand("SETSHOWTOOLBAR=1"); //show toolbar
						SendCommandListToSingleClient(aClassroom,aUser,commandList);
						commandList.Dispose();
						commandList=null;
					}
				}
			}
			catch(Exception e)
			{
				MessageBox.Show(e.ToString(),"System exception");
				WriteLog("UpdateSettingsToSingleClient exception: " + e.ToString());
			}
			GC.KeepAlive(this);
		}
		
		/// <summary>
		/// For the first entry matching both objects, sends the ASCII text "SESSIONNUM=" followed
		/// by the session object's string form to that classroom and session.
		/// </summary>
		private void SendCommandToSession(Object aClassroom,Object aSession,String aMessage)
		{
			int i;
			aMessage = aMessage + "_|_";
			
			WriteLog("SendCommandToSession : " + aSession + " Message: " + aMessage);
			for(i=0;i<sessionList.Count;i++)
			{
				if(((CSessionInformation)sessionList[i]).GetClassroomObject().Equals(aClassroom) && ((CSessionInformation)sessionList[i]).GetSessionObject().Equals(aSession))
				{
					aMessage= "SESSIONNUM" + "=" + aSession;
					aMessage = browserTool.RemoveScandicLetters(aMessage);
					cmcConnection.PassData(Encoding.ASCII.GetBytes(aMessage), 14, aClassroom, aSession);
					break;
				}				
			}			
			GC.KeepAlive(this);
		}
		
		/// <summary>
		/// Records a URL in HKCU TypedURLs when no value there already equals it. It writes to the
		/// first name "urlN" missing for N from 0 to count-1, or to "url"+count when none is
		/// missing. Example: names url0, url1, url3 get "url2". Returns 0, or -1 after a shown
		/// exception; a missing key does nothing and returns 0.
		/// </summary>
		private int AddUrlToTypedUrls(String aUrl)
		{
			Boolean trueValue = true;
			ArrayList urlList = null;
			String tmpStr = null;
			RegistryKey myKey = null;
			urlList = null;
			tmpStr = null;
			int i;
			Exception e = null;
			Boolean allreadyExists;
			int retval = 0;
			myKey = null;
			RegistryKey tmpKey = null;
			try
			{
				myKey = Registry.CurrentUser;
				// Opened writable because a value may be added below.
				tmpKey = myKey.OpenSubKey("Software\\Microsoft\\Internet Explorer\\TypedURLs",true);
				if(tmpKey != null)
				{
					urlList = new ArrayList();
					urlList.AddRange(tmpKey.GetValueNames());
					if(urlList != null)
					{
						allreadyExists = false;
						for(i=0;i<urlList.Count;i++)
						{
							// Compares stored values, not value names; a value that is not a
							// string fails the cast and ends in the catch.
							if(((string)tmpKey.GetValue(urlList[i].ToString())).CompareTo(aUrl) == 0)
							{
								allreadyExists = true;
								break;
							}
						}
						
						if(allreadyExists == false)
						{
							tmpStr = null;
							Boolean fittingKey = true;
							for(i=0; i<urlList.Count; i++)
							{
								tmpStr = "url" + i.ToString();
								if(urlList.Contains(tmpStr) == false)
								{
									fittingKey = false;
									tmpKey.SetValue(tmpStr,aUrl);
									break;
								}
							}
							if(fittingKey == trueValue)
							{
								//No fitting key found, set new key at the end of list
								tmpStr = "url" + urlList.Count;
								tmpKey.SetValue(tmpStr,aUrl);
							}
						}
					}
				}
			}
			catch(Exception ex)
			{
				e = ex;
				MessageBox.Show(e.ToString(),"System exception");
				retval = -1;
				WriteLog("AddUrlToTypedUrls exception: " + e.ToString());
			}
			finally
			{
				if(tmpKey != null)
					tmpKey.Close();
				if(myKey != null)
					myKey.Close();
			}
			
			GC.KeepAlive(this);
			return retval;
		}
		
		public String GetUrl(String aPath)
		{
			StreamReader lsr; 
			FileStream lFs = null; 
			lsr = null;
			String lUrlLine = null; 
			String lUrl = null;
			Exception e = null; 
			lFs = null; 
			lsr = null;
			lUrlLine = null; 
			lUrl = null;
			lUrl = null;
			try 
			{ 
				lFs=new FileStream(aPath, FileMode.Open);  
				lsr = new StreamReader(lFs); 
				do 
				{ 
					lUrlLine = lsr.ReadLine() ; 
					// IndexOf(...) == 0 means the line begins with "URL="; a line with the key
					// later on is skipped.
					if((lUrlLine != null) && (lUrlLine.IndexOf("URL=") == 0)) 
					{ 
						lUrl = lUrlLine.Substring(lUrlLine.IndexOf("URL=") + 4) ;
						if(lFs != null)
							lFs.Close();
						if(lsr != null)
							lsr.Close();
						GC.KeepAlive(this);
						return lUrl ; 
					} 
				} 
				while((lUrlLine != null)) ;
				lsr.Close();
			} 
			catch(Exception ex) 
			{
				e = ex;
				if(lFs != null)
					lFs.Close();
				if(lsr != null)
					lsr.Close();
				MessageBox.Show(e.ToString(),"System exception");
				WriteLog("GetUrl Exception: " + e.ToString());
			}
		 
			GC.KeepAlive(this);
				return lUrl ; 
		}
			
		/// <summary>
		/// Opens the favorites organizer as a modal dialog. Its captions are localized only when
		/// "TextAddress" resolves, the same test setLocalCulture uses. The form arrives prefilled
		/// with the window title, invalid path characters removed, and the current address.
		/// Afterwards the Favorites menu is rebuilt so additions and removals show.
		/// </summary>
		public void favoritesMenuOrganize_Click(object sender, System.EventArgs e)
		{
			FavoriteForm favoriteBrowser = null;
			favoriteBrowser = new FavoriteForm();
			if(getLocalizedTextFromArray("TextAddress").Length > 0)
			{
				favoriteBrowser.Text = getLocalizedTextFromArray("TextFavoriteFormTitle");
				favoriteBrowser.groupBoxAddFavorite.Text = getLocalizedTextFromArray("TextGroupBoxAddFavorite");
				favoriteBrowser.labelFavoriteName.Text = getLocalizedTextFromArray("TextLabelFavoriteName");
				favoriteBrowser.labelAddress.Text = getLocalizedTextFromArray("TextLabelAddress");
				favoriteBrowser.buttonAddFavorite.Text = getLocalizedTextFromArray("TextButtonAddFavorite");
				favoriteBrowser.groupBoxRemoveFavorite.Text = getLocalizedTextFromArray("TextGroupBoxRemoveFavorite");
				favoriteBrowser.buttonRemoveFavorite.Text = getLocalizedTextFromArray("TextButtonRemoveFavorite");
				favoriteBrowser.buttonClose.Text = getLocalizedTextFromArray("TextButtonClose");
				favoriteBrowser.buttonNewFolder.Text = getLocalizedTextFromArray("TextButtonNewFavoriteFolder");
				favoriteBrowser.buttonDeleteFolder.Text = getLocalizedTextFromArray("TextButtonDeleteFavoriteFolder");
				favoriteBrowser.errorMessageInvalidParameterCaption = getLocalizedTextFromArray("TextErrorMessageInvalidParameterCaption");
				favoriteBrowser.errorMessageInvalidParameterContent = getLocalizedTextFromArray("TextErrorMessageInvalidParameterContent");
				favoriteBrowser.errorMessageUnableToDeleteFile = getLocalizedTextFromArray("TextErrorMessageUnableToDeleteFile");
				favoriteBrowser.errorMessageFolderExistsCaption = getLocalizedTextFromArray("TextErrorMessageDirectoryExistsCaption");
				favoriteBrowser.errorMessageFolderExistsContent = getLocalizedTextFromArray("TextNotificationDirectoryExistsContent");
				favoriteBrowser.messageBoxDeleteFolderCaption = getLocalizedTextFromArray("TextMessageBoxDeleteFolderCaption");
				favoriteBrowser.messageBoxDeleteFolderContent = getLocalizedTextFromArray("TextMessageBoxDeleteFolderContent");
				favoriteBrowser.createFolderTitle = getLocalizedTextFromArray("TextCreateFolderFormTitle");
				favoriteBrowser.createFolderLabelNameText = getLocalizedTextFromArray("TextCreateFolderLabelNameText");
				favoriteBrowser.createFolderCreateButtonText = getLocalizedTextFromArray("TextCreateFolderCreateButtonText");
				favoriteBrowser.createFolderCancelButtonText = getLocalizedTextFromArray("TextCreateFolderCancelButtonText");
			}
			favoriteBrowser.textBoxBookMarkName.Text = RemoveIllegalFileNameChars(this.Text);
			favoriteBrowser.currentWebPageUrl = this.comboBoxAddress.Text;
			favoriteBrowser.ShowDialog();
			PopulateFavoriteMenuItems();
			if (favoriteBrowser != null)
				favoriteBrowser.Dispose();
			favoriteBrowser = null;
			GC.KeepAlive(this);
		}

		/// <summary>
		/// Adds a session entry on the UI thread. Off the UI thread it calls itself through Invoke,
		/// but that path returns -1 whatever the marshalled call produced. On the UI thread it
		/// returns 2 if a matching entry exists, 0 after creating, initialising and appending one,
		/// and -1 on exception.
		/// </summary>
		public short CreateSession(String aSessionName,Object aClassroom,Object aSession)
		{
			int retval, i;
			Object[] invokeParams = new object[3];
			Exception e = null;
			CSessionInformation tmpSessionInfo = null;
			tmpSessionInfo=null;
			retval = -1;
			if(this.InvokeRequired)
			{
				CreateSessionDelegate cSessionDelegate = null;
				cSessionDelegate=new CreateSessionDelegate(this.CreateSession);
				invokeParams[0]=aSessionName;
				invokeParams[1]=aClassroom;
				invokeParams[2]=aSession;
				
				this.Invoke(cSessionDelegate,invokeParams);
			}
			else
			{
				try
				{
					for (i=0; i<sessionList.Count; i++)
					{
						if(((CSessionInformation)sessionList[i]).GetClassroomObject().Equals(aClassroom) && ((CSessionInformation)sessionList[i]).GetSessionObject().Equals(aSession))
						{
							// The scan goes on after a match, but retval stays 2 and no entry is
							// added.
							retval = 2;
						}
					}
					
					if(retval == -1)
					{
						tmpSessionInfo=new CSessionInformation();
						int tmpVal=0;
						tmpVal=tmpSessionInfo.InitialiseSession(aClassroom,aSession,aSessionName);
						sessionList.Add(tmpSessionInfo);
						retval=0;
					}
				}
				catch(Exception ex)
				{
					e = ex;
					MessageBox.Show(e.ToString(),"System exception");
					WriteLog("CreateSession Exception: " + e.ToString());
					retval = -1;
				}
				
				GC.KeepAlive(this);
				return (short)retval;
			}
			return (short)retval;
		}
		
		/// <summary>
		/// Removes a session on the UI thread: first its tab, found by Tag, then its list entry,
		/// after unhooking events and disposing it. The marshalling path returns -1, like
		/// CreateSession.
		/// </summary>
		public short DeleteSession(Object aClassroom,Object aSession)
		{
			Boolean trueValue = true;
			int retval, i, j;
			Object[] invokeParams = new object[2];
			Exception e = null;
			CSessionInformation delCSessionInfo = null;
			e = null;
			retval = -1;
			if(this.InvokeRequired)
			{
				DeleteSessionDelegate cSessionDelegate = null;
				cSessionDelegate=new DeleteSessionDelegate(this.DeleteSession);
				invokeParams[0]=aClassroom;
				invokeParams[1]=aSession;
				this.Invoke(cSessionDelegate,invokeParams);
			}
			else
			{
				try
				{	
					// The tab search is bounded by sessionList.Count, which relies on
					// UpdateSessions having built one tab per session.
					for(j=0;j<sessionList.Count;j++)
					{
						if(((TabPage)(tabControlSessions.TabPages[j])).Tag.Equals(aSession) == trueValue)
						{
							tabControlSessions.Focus(); // Mono cannot remove a page that holds the focus
							tabControlSessions.TabPages.RemoveAt(j);
							break;
						}
					}
					for(i=0; i<sessionList.Count; i++)
					{
						if(((CSessionInformation)sessionList[i]).GetClassroomObject().Equals(aClassroom) && ((CSessionInformation)sessionList[i]).GetSessionObject().Equals(aSession))
						{
							// Events are unhooked before Dispose so the disposed session cannot
							// call back into the form.
							UnHookSessionEvents(i);
							delCSessionInfo = GetSessionObject(i);
							if(delCSessionInfo != null)
								delCSessionInfo.Dispose();
							sessionList.RemoveAt(i);
							break;
						}
					}
					retval = 0;
				}
				catch(Exception ex)
				{
					e = ex;
					MessageBox.Show(e.ToString(),"System exception");
					WriteLog("DeleteSession exception: " + e.ToString());
					retval = -1;
				}
				
				GC.KeepAlive(this);
				return (short)retval;
			}
			invokeParams = null;
			return (short)retval;
		}
		
		/// <summary>
		/// Sends the first matching session to its home page after clearing its navigation-tracking
		/// fields; on the UI thread it returns 0, and the marshalling path also returns 0.
		/// </summary>
		public short GoHome(Object aClassroom, Object aSession)
		{
			int i;
			Object[] invokeParams = new object[2];
			if(this.InvokeRequired)
			{
				GoHomeDelegate cSessionDelegate = null;
				cSessionDelegate=new GoHomeDelegate(this.GoHome);
				invokeParams[0]=aClassroom;
				invokeParams[1]=aSession;
				this.Invoke(cSessionDelegate,invokeParams);
			}
			else
			{
				for(i=0;i<sessionList.Count;i++)
				{
					if(((CSessionInformation)sessionList[i]).GetClassroomObject().Equals(aClassroom) && ((CSessionInformation)sessionList[i]).GetSessionObject().Equals(aSession))
					{
						((CSessionInformation)sessionList[i]).SetBrowserEnabledState(true);
						((CSessionInformation)sessionList[i]).SetTopLevelDisp(null);
						((CSessionInformation)sessionList[i]).SetCurrentURL("");
						((CSessionInformation)sessionList[i]).SetFirstURLLocation("");
						((CSessionInformation)sessionList[i]).SetLocationURL("");
						((CSessionInformation)sessionList[i]).SetRefreshURL("");
						((CSessionInformation)sessionList[i]).SetCanAddFrame(true);
						((CSessionInformation)sessionList[i]).GoHome();
						break;
					}
				}
			}
			
			GC.KeepAlive(this);
			return 0;
		}
		
		/// <summary>
		/// Creates the one-column "url" table on the first call and clears its rows on later calls.
		/// It then adds a row for each non-empty value under HKCU TypedURLs, in the order
		/// GetValueNames returns. Returns 0, or -1 after a shown exception.
		/// </summary>
		private int LoadTypedUrlsToDataTable()
		{
			RegistryKey reg = null;
			String[] urlArr = null;
			DataColumn myDataColumn = null;
			Exception e = null;
			DataRow myDataRow = null;
			RegistryKey myKey = null;
			reg = null;
			urlArr = null;
			myDataRow = null;
			e = null;
			int retval=0;
			myKey = null;
			reg = null;
			try
			{
				if(urlDataTable != null)
					urlDataTable.Clear();
				else
				{
					urlDataTable = new DataTable("UrlTable");
					myDataColumn = new DataColumn();
					myDataColumn.ColumnName = "url";
					myDataColumn.DataType = System.Type.GetType("System.String");
					urlDataTable.Columns.Add(myDataColumn);
				}
				myKey = null;
				reg = null;
				myKey = Registry.CurrentUser;
				reg = myKey.OpenSubKey("Software\\Microsoft\\Internet Explorer\\TypedURLs");
				if(reg != null)
				{
					urlArr = reg.GetValueNames();
					if(urlArr != null)
					{
						for(int i=0; i<urlArr.Length; i++)
						{
							// A value that is not a string fails the cast and ends the load in the
							// catch, keeping the rows added so far.
							if(((String)(reg.GetValue((String)urlArr.GetValue(i)))).Length > 0)
							{
								myDataRow = urlDataTable.NewRow();
								myDataRow["url"] = reg.GetValue((String)urlArr.GetValue(i));
								urlDataTable.Rows.Add(myDataRow);
							}
						}
					}
				}
			}
			catch(Exception ex)
			{
				e = ex;
				retval = -1;
				MessageBox.Show(e.ToString(),"System exception");
				WriteLog("LoadTypedUrlsToDataTable exception: " + e.ToString());
			}
			
			GC.KeepAlive(this);
			return retval;
		}
		
		/// <summary>
		/// Clears the address drop-down and refills it from urlDataTable. Returns 1 if any rows
		/// were added, 0 if none and -1 on exception. The branch depends on whether the address box
		/// has text, not on aUrl: calls passing "" while the box holds text filter with "%%", which
		/// matches every row.
		/// </summary>
		private int FilterComboBox(String aUrl)
		{
			DataView filter = null;
			int retval, i, j;
			Exception e = null;
			DataRowView row;
			String filterExpression;
			retval=0;
			try
			{
				filter = new DataView();
				this.comboBoxAddress.Items.Clear();
				filter.Table = urlDataTable;
				if(comboBoxAddress.Text.Length > 0)
				{
					// Escapes for a DataView LIKE pattern: quotes are doubled for the string
					// literal, and '[' is bracketed before '_' and '%' so the brackets added for
					// those are not escaped again. Example: "a_b%" becomes "a[_]b[%]".
					aUrl = aUrl.Replace("'","''");
					aUrl = aUrl.Replace("[","[[]");
					aUrl = aUrl.Replace("_","[_]");
					aUrl = aUrl.Replace("%","[%]");
					// "abc" gives "url LIKE '%abc%'", matching any stored URL that contains abc.
					filterExpression = "url LIKE '%" + aUrl + "%'";
					filter.RowFilter = filterExpression;
					for (j=0;j<filter.Count;j++)
					{
						row=filter[j];
						comboBoxAddress.Items.Add(row["url"].ToString());
					}
					if(filter.Count > 0)
						retval = 1;
					else
						retval = 0;
				}
				else
				{
					for (i=0;i<filter.Count; ++i)
					{
						comboBoxAddress.Items.Add(filter[i]["url"].ToString());
					}
					if(filter.Count > 0)
						retval = 1;
					else
						retval = 0;
				}
			}
			catch(Exception ex)
			{
				e = ex;
				retval = -1;
				MessageBox.Show(e.ToString(),"System exception");
				WriteLog("FilterComboBox exception: " + e.ToString());
			}
			GC.KeepAlive(this);
			return retval;
		}
		
		/// <summary>
		/// Rebuilds the tabs and copies the active session's state onto the window; off the UI
		/// thread it marshals itself and returns -1. The entry list is reordered first so list
		/// indices match tab indices. The active tab is found by name, or tab 0 is used when the
		/// name is absent. Returns 0, or -1 after a shown exception.
		/// </summary>
		private short UpdateSessions()
		{
			Boolean trueValue = true;
			int retval, i, j;
			ArrayList tmpSessionNames;
			Exception e = null;
			Boolean activeSessionFound;
			activeSessionFound=false;
			retval=-1;
			if(this.InvokeRequired)
			{
				UpdateSessionsDelegate cSessionsDelegate = null;
				cSessionsDelegate=new UpdateSessionsDelegate(this.UpdateSessions);
				this.Invoke(cSessionsDelegate);
			}
			else
			{
				try
				{
					ArrangeSessions();
					// Layout is suspended while tabs are cleared and re-added, and resumed in
					// finally even if the rebuild throws.
					this.SuspendLayout();
					try
					{
						tabControlSessions.Focus(); // Mono cannot clear pages that hold the focus
						tabControlSessions.TabPages.Clear();
						// The ALL-style entry (classroom equals session object) gets the first
						// tab; the loop below skips by the name "ALL", so the two match only when
						// that entry is the one named "ALL".
						if(GetSessionObject("ALL") != null)
						{
							tabControlSessions.TabPages.Add(GetSessionObject("ALL").GetTabPage());
						}
						tmpSessionNames = new ArrayList();
						for (i=0;i<sessionList.Count;i++)
						{
							if(((CSessionInformation)sessionList[i]).GetSessionName().CompareTo("ALL") == 0)
								continue;
							tmpSessionNames.Add(((CSessionInformation)sessionList[i]).GetSessionName());
						}
						// Remaining names are sorted with the default comparer, the same order
						// ArrangeSessions gave the list.
						tmpSessionNames.Sort();
						for(j=0;j<tmpSessionNames.Count;j++)
						{
							tabControlSessions.TabPages.Add(GetSessionObject(tmpSessionNames[j] as String).GetTabPage());
						}
					}
					finally
					{
						this.ResumeLayout();
					}
					activeSessionFound=false;
					for (i=0;i<sessionList.Count;i++)
					{
						WriteLog("Form1::UpdateSessions() GetSessionObject(sessionIndex)->GetSessionName(): " + GetSessionObject(i).GetSessionName());
						WriteLog("Form1::UpdateSessions() activeSessionName: " + activeSessionName);
						if(((CSessionInformation)sessionList[i]).GetSessionName().CompareTo(activeSessionName) == 0)
						{
							WriteLog("UpdateSessions activesession name: " + activeSessionName);
							// Setting SelectedIndex raises SelectedIndexChanged; when
							// activateSession is set, that handler only clears the flag and leaves
							// this state in place.
							tabControlSessions.SelectedIndex=i;
							this.Text=((CSessionInformation)sessionList[i]).GetBrowserTitle();
							this.comboBoxAddress.Text=((CSessionInformation)sessionList[i]).GetCurrentURL();
							activeSessionName=((CSessionInformation)sessionList[i]).GetSessionName();
							this.ToolBarButtonsBackButton.Enabled=((CSessionInformation)sessionList[i]).GetGoBackButtonState();
							this.ToolBarButtonsForwardButton.Enabled=((CSessionInformation)sessionList[i]).GetGoForwardButtonState();
							this.ToolBarButtonsStopButton.Enabled=((CSessionInformation)sessionList[i]).GetStopButtonState();
							this.ToolBarButtonsRefreshButton.Enabled=((CSessionInformation)sessionList[i]).GetRefreshButtonState();
							this.MenuItemBack.Enabled=((CSessionInformation)sessionList[i]).GetGoBackButtonState();
							this.MenuItemForward.Enabled=((CSessionInformation)sessionList[i]).GetGoForwardButtonState();
							this.MenuItemStop.Enabled=((CSessionInformation)sessionList[i]).GetStopButtonState();
							this.MenuItemRefresh.Enabled=((CSessionInformation)sessionList[i]).GetRefreshButtonState();
							if (((CSessionInformation)sessionList[i]).GetFollowPolicy() == trueValue)
							{
								WriteLog("Session follow policy is true");
								this.ToolBarButtonsFollowButton.Enabled=true;
								this.ToolBarButtonsFollowButton.Pushed=true;
								this.ToolBarButtonsSettingsButton.Enabled=false;
							}
							else
							{
								WriteLog("Session follow policy is false");
								this.ToolBarButtonsFollowButton.Enabled=true;
								this.ToolBarButtonsFollowButton.Pushed=false;
								this.ToolBarButtonsSettingsButton.Enabled=true;
							}
							activeSessionFound=true;
							break;
						}					
					}
					// No entry has the active name, for instance after that session was deleted,
					// so the first entry becomes active. With no entries, sessionList[0] throws
					// and the catch returns -1.
					if(activeSessionFound == false)
					{
						int z;
						z = 0;
						tabControlSessions.SelectedIndex=z;
						activeSessionName=((CSessionInformation)sessionList[z]).GetSessionName();
						this.Text=((CSessionInformation)sessionList[z]).GetBrowserTitle();
						this.comboBoxAddress.Text=((CSessionInformation)sessionList[z]).GetCurrentURL();
						activeSessionName=((CSessionInformation)sessionList[z]).GetSessionName();
						this.ToolBarButtonsBackButton.Enabled=((CSessionInformation)sessionList[z]).GetGoBackButtonState();
						this.ToolBarButtonsForwardButton.Enabled=((CSessionInformation)sessionList[z]).GetGoForwardButtonState();
						this.ToolBarButtonsStopButton.Enabled=((CSessionInformation)sessionList[z]).GetStopButtonState();
						this.ToolBarButtonsRefreshButton.Enabled=((CSessionInformation)sessionList[z]).GetRefreshButtonState();
						// The follow-policy block below sets the Follow button's Enabled to true
						// in both branches, replacing this value.
						this.ToolBarButtonsFollowButton.Enabled=((CSessionInformation)sessionList[z]).GetFollowButtonState();
						this.MenuItemBack.Enabled=((CSessionInformation)sessionList[z]).GetGoBackButtonState();
						this.MenuItemForward.Enabled=((CSessionInformation)sessionList[z]).GetGoForwardButtonState();
						this.MenuItemStop.Enabled=((CSessionInformation)sessionList[z]).GetStopButtonState();
						this.MenuItemRefresh.Enabled=((CSessionInformation)sessionList[z]).GetRefreshButtonState();
						if (((CSessionInformation)sessionList[z]).GetFollowPolicy() == trueValue)
						{
							WriteLog("Session follow policy is true");
							this.ToolBarButtonsFollowButton.Enabled=true;
							this.ToolBarButtonsFollowButton.Pushed=true;
							this.ToolBarButtonsSettingsButton.Enabled=false;
						}
						else
						{
							WriteLog("Session follow policy is false");
							this.ToolBarButtonsFollowButton.Enabled=true;
							this.ToolBarButtonsFollowButton.Pushed=false;
							this.ToolBarButtonsSettingsButton.Enabled=true;
						}
					}
					retval=0;
				}
				catch(Exception ex)
				{
					e = ex;
					MessageBox.Show(e.ToString(),"System exception");
					WriteLog("UpdateSessions exception: " + e.ToString());
					retval = -1;
				}
				
				GC.KeepAlive(this);
				return (short)retval;
			}
			return (short)retval;
		}

		/// <summary>
		/// Returns the characters before the first '=', or the whole string when there is none;
		/// "SETTINGREQUEST" gives "SETTINGREQUEST".
		/// </summary>
		private String ParseCMCCommand(String aMessage)
		{
			short i;
			String tempstring = null;
			tempstring="";
			for(i=0; i<(aMessage.Length ); i++)
			{
				if(aMessage.Substring(i,1).CompareTo("=") == 0)
				{
					break;
				}
				else
				{
					tempstring=tempstring+aMessage.Substring(i,1);
				}
			}
			GC.KeepAlive(this);
			return tempstring;
		}

		/// <summary>
		/// Returns everything after the first '=', or "" when there is none; "A=B=C" gives "B=C".
		/// The flag is set after each character is checked, so the first '=' itself is not copied.
		/// </summary>
		private String ParseCMCValue(String aMessage)
		{
			Boolean KEY_PARSED = true;
			short i;
			String tempstring = null;
			Boolean assignmentReached = false;
			tempstring = "";
			for(i=0; i<(aMessage.Length ); i++)
			{
				if(assignmentReached == KEY_PARSED)
				{
					tempstring=tempstring+aMessage.Substring(i,1);
				}
				if(aMessage.Substring(i,1).CompareTo("=") == 0)
				{
					assignmentReached = true;
				}
			}
			GC.KeepAlive(this);
			return tempstring;
		}

		/// <summary>
		/// Rebuilds sessionList in display order: names are sorted with the default culture-aware
		/// comparer, and "ALL", if present, moves to the front. Example: "b", "ALL", "a" sort to
		/// "a", "ALL", "b" and end as "ALL", "a", "b". Returns 0, or -1 after a shown exception.
		/// </summary>
		private short ArrangeSessions()
		{
			ArrayList tmpNameList = null;
			int i, j;
			ArrayList tmpNameList2;
			int retVal;
			Exception e = null;
			ArrayList tmpSessionList;
			tmpNameList2 = null;
			e = null;
			WriteLog("ArrangeSessions function started.");
			tmpSessionList = null;
			retVal=-1;
			try
			{
				tmpSessionList=new ArrayList();
				tmpNameList=new ArrayList();
				for (i=0;i < sessionList.Count;i++)
				{
					tmpNameList.Add(((CSessionInformation)sessionList[i]).GetSessionName());
				}
				tmpNameList.Sort();
				for (j=0;j<tmpNameList.Count;j++)
				{
					if(tmpNameList[j].ToString().CompareTo("ALL") == 0)
					{
						tmpNameList2=new ArrayList();
						tmpNameList2.Add("ALL");
						for(i=0;i < tmpNameList.Count;i++)
						{
							if(tmpNameList[i].ToString().CompareTo("ALL") != 0)
							{
								tmpNameList2.Add(tmpNameList[i]);
							}
						}
						tmpNameList.Clear();
						tmpNameList=tmpNameList2;
						break;
					}
				}
				// For each name in order, every entry with that name is appended to the new list.
				for(j=0;j<tmpNameList.Count;j++)
				{
					for(i=0;i<sessionList.Count;i++)
					{
						if(((CSessionInformation)sessionList[i]).GetSessionName().CompareTo(tmpNameList[j].ToString()) == 0)
						{
							tmpSessionList.Add(sessionList[i]);
						}
					}
				}
				sessionList.Clear();
				// sessionList now refers to a new list; the old one was cleared just before, so
				// any other reference to it sees no entries.
				sessionList=tmpSessionList;
				retVal=0;
			}
			catch(Exception ex)
			{
				e = ex;
				retVal=-1;
				MessageBox.Show(e.ToString(),"System exception");
				WriteLog("ArrangeSessions Exception: " + e.ToString());
			}
			
			GC.KeepAlive(this);
			short xretVal=(short)retVal;
			return xretVal;
		}

		//=========================EVENT HANDLERS===============================
		private void MenuItemStop_Click(object sender, System.EventArgs e)
		{
			int i;
			// Stops loading in the active session and clears its navigation-tracking fields. Stop
			// is then marked unavailable and Refresh available before the toolbar and menus are
			// refreshed.
			for(i=0;i<sessionList.Count;i++)
			{
				if(((CSessionInformation)sessionList[i]).GetSessionName().CompareTo(activeSessionName) == 0)
				{
					((CSessionInformation)sessionList[i]).SetBrowserEnabledState(true);
					((CSessionInformation)sessionList[i]).SetTopLevelDisp(null);
					((CSessionInformation)sessionList[i]).SetCurrentURL("");
					((CSessionInformation)sessionList[i]).SetFirstURLLocation("");
					((CSessionInformation)sessionList[i]).SetLocationURL("");
					((CSessionInformation)sessionList[i]).SetRefreshURL("");
					((CSessionInformation)sessionList[i]).SetCanAddFrame(true);
					((CSessionInformation)sessionList[i]).SetRefreshURL("");
					((CSessionInformation)sessionList[i]).SetStopButtonState(false);
					((CSessionInformation)sessionList[i]).SetRefreshButtonState(true);
					((CSessionInformation)sessionList[i]).GetBrowser().Stop();
					UpdateToolbarAndMenuItems();
				}
			}
		}

		/// <summary>
		/// Enter commits the typed address. It is added to the drop-down, stored in TypedURLs and
		/// the table reloaded so later filtering includes it. The active session then navigates to
		/// it after its navigation-tracking fields are cleared.
		/// </summary>
		private void comboBoxAddress_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			// Keys.Enter is 13, the carriage-return character that KeyPress reports for the Enter
			// key.
			if(e.KeyChar == (int)Keys.Enter)
			{
				AddUrlToAddressComboBox_EventHandler(comboBoxAddress.Text);
				AddUrlToTypedUrls(comboBoxAddress.Text);
				LoadTypedUrlsToDataTable();
				int i;
				for(i=0;i<sessionList.Count;i++)
				{
					if(((CSessionInformation)sessionList[i]).GetSessionName().CompareTo(activeSessionName) == 0)
					{
						((CSessionInformation)sessionList[i]).SetBrowserEnabledState(true);
						((CSessionInformation)sessionList[i]).SetTopLevelDisp(null);
						((CSessionInformation)sessionList[i]).SetCurrentURL("");
						((CSessionInformation)sessionList[i]).SetFirstURLLocation("");
						((CSessionInformation)sessionList[i]).SetLocationURL("");
						((CSessionInformation)sessionList[i]).SetRefreshURL("");
						((CSessionInformation)sessionList[i]).SetCanAddFrame(true);
						((CSessionInformation)sessionList[i]).Navigate(comboBoxAddress.Text);
						break;
					}
				}
			}
			
			GC.KeepAlive(this);
		}

		/// <summary>
		/// Marks a tab change for the address box. If activateSession was set by a create or
		/// delete, it only clears that flag. Otherwise the session on the selected tab becomes
		/// active and its state is copied to the window. Follow is then disabled when the ALL entry
		/// is following and the active tab is not ALL.
		/// </summary>
		private void tabControlSessions_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			Boolean trueValue = true;
			int i;
			Boolean tmpSessionAllFollowPolicy;
			Exception eee = null;
			WriteLog("tabControlSessions_SelectedIndexChanged");
			try
			{
				sessionTabChanged = true;
				if(activateSession == trueValue)
				{
					activateSession = false;
				}
				else
				{
					// SelectedIndex is -1 when no tab is selected; the first entry is used then,
					// and with no entries the window closes and the loops below run zero times.
					if(tabControlSessions.SelectedIndex != -1)
						activeSessionName = tabControlSessions.TabPages[tabControlSessions.SelectedIndex].Text;
					else if (sessionList.Count > 0)
						activeSessionName = GetSessionObject(0).GetSessionName();
					else
						Close();
					for(i=0;i<sessionList.Count;i++)
					{
						if(((CSessionInformation)sessionList[i]).GetSessionName().CompareTo(activeSessionName) == 0)
						{
							this.Text=((CSessionInformation)sessionList[i]).GetBrowserTitle();
							this.comboBoxAddress.Text=((CSessionInformation)sessionList[i]).GetCurrentURL();
							activeSessionName=((CSessionInformation)sessionList[i]).GetSessionName();
							this.ToolBarButtonsBackButton.Enabled=((CSessionInformation)sessionList[i]).GetGoBackButtonState();
							this.ToolBarButtonsForwardButton.Enabled=((CSessionInformation)sessionList[i]).GetGoForwardButtonState();
							this.ToolBarButtonsStopButton.Enabled=((CSessionInformation)sessionList[i]).GetStopButtonState();
							this.ToolBarButtonsRefreshButton.Enabled=((CSessionInformation)sessionList[i]).GetRefreshButtonState();
							this.ToolBarButtonsFollowButton.Enabled=((CSessionInformation)sessionList[i]).GetFollowButtonState();
							if(((CSessionInformation)sessionList[i]).GetFollowButtonState() == trueValue)
							{
								WriteLog("tabControlSessions_SelectedIndexChanged session followButtonstate = true");
							}
							else
							{
								WriteLog("tabControlSessions_SelectedIndexChanged session followButtonstate = false");
							}
							this.MenuItemBack.Enabled=((CSessionInformation)sessionList[i]).GetGoBackButtonState();
							this.MenuItemForward.Enabled=((CSessionInformation)sessionList[i]).GetGoForwardButtonState();
							this.MenuItemStop.Enabled=((CSessionInformation)sessionList[i]).GetStopButtonState();
							this.MenuItemRefresh.Enabled=((CSessionInformation)sessionList[i]).GetRefreshButtonState();
							//Followbrowser to be next visible should be enabled when session all is disabled
							(sessionList[i] as CSessionInformation).GetBrowser().AllowNavigation = (sessionList[i] as CSessionInformation).GetBrowserEnabledState();
							if (((CSessionInformation)sessionList[i]).GetFollowPolicy() == trueValue)
							{
								WriteLog("Session follow policy is true");
								this.ToolBarButtonsFollowButton.Enabled=true;
								this.ToolBarButtonsFollowButton.Pushed=true;
								this.ToolBarButtonsSettingsButton.Enabled=false;
							}
							else
							{
								WriteLog("Session follow policy is false");
								this.ToolBarButtonsFollowButton.Enabled=true;
								this.ToolBarButtonsFollowButton.Pushed=false;
								this.ToolBarButtonsSettingsButton.Enabled=true;
							}
						}
					}
					WriteLog("Test if session all is in follow mode");
					tmpSessionAllFollowPolicy = false;
					for(i=0; i<sessionList.Count;++i)
					{
						if(((CSessionInformation)sessionList[i]).GetSessionName().CompareTo("ALL") == 0)
						{
							if(((CSessionInformation)sessionList[i]).GetFollowPolicy() == trueValue)
							{
								WriteLog("tmpSessionAllFollowPolicy = true");
								tmpSessionAllFollowPolicy = true;
							}
							else
							{
								WriteLog("tmpSessionAllFollowPolicy = false");
								tmpSessionAllFollowPolicy = false;
							}
							break;
						}
					}
					
					//Followbrowser to be next visible should be enabled when session all is disabled
					//Followbrowser follow policy is true and current session is not session all
					if(tmpSessionAllFollowPolicy == trueValue && activeSessionName.CompareTo("ALL") != 0)
					{
						WriteLog("Disable follow button");
						this.ToolBarButtonsFollowButton.Enabled=false;
					}
					else
					{
						WriteLog("Enable follow button");
						this.ToolBarButtonsFollowButton.Enabled=true;
					}
				}
			}
			catch(Exception ee)
			{
				eee = ee;
				MessageBox.Show(eee.ToString(),"System exception");
				WriteLog("tabControlSessions_SelectedIndexChanged Exception: " + eee.ToString());
			}
			
			GC.KeepAlive(this);
		}

		/// <summary>
		/// Navigates the active session when the address changes, except in two cases. The first
		/// change after a tab switch is consumed. A change is also skipped when it matches the
		/// session's location URL or a refresh is pending, and the pending refresh URL is cleared
		/// in both of those cases.
		/// </summary>
		private void comboBoxAddress_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			if (!cursorPressed)
			{
				int i;
				Boolean trueValue = true;
				for(i=0;i<sessionList.Count;i++)
				{
					if(((CSessionInformation)sessionList[i]).GetSessionName().CompareTo(activeSessionName) == 0)
					{
						if(sessionTabChanged == trueValue)
						{
							sessionTabChanged = false;
						}
						else
						{
							if(((CSessionInformation)sessionList[i]).GetLocationURL().CompareTo(comboBoxAddress.Text) != 0)
							{
								// A non-empty refresh URL means a Refresh changed the text, so no
								// new navigation starts; the refresh URL is cleared right after in
								// either case.
								if(((CSessionInformation)sessionList[i]).GetRefreshURL().Length == 0)
								{
									((CSessionInformation)sessionList[i]).SetBrowserEnabledState(true);
									((CSessionInformation)sessionList[i]).SetTopLevelDisp(null);
									((CSessionInformation)sessionList[i]).SetCurrentURL("");
									((CSessionInformation)sessionList[i]).SetFirstURLLocation("");
									((CSessionInformation)sessionList[i]).SetLocationURL("");
									((CSessionInformation)sessionList[i]).SetRefreshURL("");
									((CSessionInformation)sessionList[i]).SetCanAddFrame(true);
									((CSessionInformation)sessionList[i]).Navigate(comboBoxAddress.Text);
								}
								((CSessionInformation)sessionList[i]).SetRefreshURL("");
							}
						}
					}
				}
			}
			GC.KeepAlive(this);
		}

		/// <summary>
		/// Connects one session's callbacks to this form. Three are assigned with '=', replacing
		/// any earlier handler, and the rest are added with '+='. RequestAddressComboBoxText_Event
		/// gets two handlers; a multicast delegate with a return value gives the last handler's
		/// result, so callers get the address text.
		/// </summary>
		private void HookSessionEvents(int aSessionIndex)
		{
			CSessionInformation tmpSession;
			tmpSession=null;
			tmpSession=GetSessionObject(aSessionIndex);

			tmpSession.RequestActiveSession_Event        = new NSessionInformation.CSessionInformation.delegateRequestActiveSession_Event(RequestActiveSessionName_EventHandler);
            tmpSession.RequestSessionCount_Event         = new CSessionInformation.delegateRequestSessionCount_Event(RequestSessionCount_EventHandler);
            tmpSession.RequestAddressComboBoxText_Event += new CSessionInformation.delegateRequestAddressComboBoxText_Event(this.RequestActiveSessionName_EventHandler);
            tmpSession.UpdateStatusBarText_Event        += new CSessionInformation.delegateUpdateStatusBarText_Event(this.UpdateStatusBarText_EventHandler);
            tmpSession.UpdateBrowserTitle_Event         += new CSessionInformation.delegateUpdateBrowserTitle_Event(this.UpdateTitle_EventHandler);
            tmpSession.RequestLocalizedText_Event       += new CSessionInformation.delegateRequestLocalizedText_Event(getLocalizedTextFromArray);
            tmpSession.UpdateBackButtonState_Event      += new CSessionInformation.delegateUpdateBackButtonState_Event(this.UpdateBackButtonState_EventHandler);
            tmpSession.UpdateForwardButtonState_Event   += new CSessionInformation.delegateUpdateForwardButtonState_Event(this.UpdateForwardButtonState_EventHandler);
            tmpSession.UpdateStopButtonState_Event      += new CSessionInformation.delegateUpdateStopButtonState_Event(this.UpdateStopButtonState_EventHandler);
            tmpSession.UpdateRefreshButtonState_Event   += new CSessionInformation.delegateUpdateRefreshButtonState_Event(this.UpdateRefreshButtonState_EventHandler);
            tmpSession.UpdateHomeButtonState_Event      += new CSessionInformation.delegateUpdateHomeButtonState_Event(this.UpdateHomeButtonState_EventHandler);
            tmpSession.UpdateSearchButtonState_Event    += new CSessionInformation.delegateUpdateSearchButtonState_Event(this.UpdateSearchButtonState_EventHandler);
            tmpSession.UpdatePrintButtonState_Event     += new CSessionInformation.delegateUpdatePrintButtonState_Event(this.UpdatePrintButtonState_EventHandler);
            tmpSession.UpdateSendButtonState_Event      += new CSessionInformation.delegateUpdateSendButtonState_Event(this.UpdateSendButtonState_EventHandler);
            tmpSession.UpdateFollowButtonState_Event    += new CSessionInformation.delegateUpdateFollowButtonState_Event(this.UpdateFollowButtonState_EventHandler);
            tmpSession.UpdateSettingsButtonState_Event  += new CSessionInformation.delegateUpdateSettingsButtonState_Event(this.UpdateSettingsButtonState_EventHandler);
            tmpSession.AddURLToAddressComboBox_Event    += new CSessionInformation.delegateAddURLToAddressComboBox_Event(this.AddUrlToAddressComboBox_EventHandler);
            tmpSession.RequestAddressComboBoxText_Event += new CSessionInformation.delegateRequestAddressComboBoxText_Event(this.RequestAddressComboBoxText_EventHandler);
            tmpSession.SetAddressComboBoxText_Event     += new CSessionInformation.delegateSetAddressComboBoxText_Event(this.SetAddressComboBoxText_EventHandler);
            tmpSession.UnFocusAddressComboBox_Event     += new CSessionInformation.delegateUnFocusAddressComboBox_Event(this.UnFocusAddressComboBox_EventHandler);
            tmpSession.SetComboBoxAddressState_Event     = new CSessionInformation.delegateSetComboBoxAddressState_Event(SetComboBoxAddressState_EventHandler);
            tmpSession.SendCommandListToSession_Event   += new CSessionInformation.delegateSendCommandListToSession_Event(this.SendCommandListToSession);
            tmpSession.WriteLog_Event                   += new CSessionInformation.delegateWriteLog_Event(this.WriteLog);
            tmpSession.SendElementToSession_Event       += new CSessionInformation.delegateSendElementToSession_Event(this.SendElementToSession_Event);
            tmpSession.SendElementToAll_Event           += new CSessionInformation.delegateSendElementToAll_Event(this.SendElementToAll_Event);

			GC.KeepAlive(this);
		}

		/// <summary>
		/// Removes the handlers added with '+='; the three set with '=' stay assigned. Removing a
		/// freshly created delegate works because delegate equality compares target and method.
		/// </summary>
		private void UnHookSessionEvents(int aSessionIndex)
		{
			CSessionInformation tmpSession;
			tmpSession=null;
			tmpSession=GetSessionObject(aSessionIndex);
			tmpSession.RequestAddressComboBoxText_Event-=new CSessionInformation.delegateRequestAddressComboBoxText_Event(this.RequestActiveSessionName_EventHandler);
			tmpSession.UpdateStatusBarText_Event-=new CSessionInformation.delegateUpdateStatusBarText_Event(this.UpdateStatusBarText_EventHandler);
			tmpSession.UpdateBrowserTitle_Event-=new CSessionInformation.delegateUpdateBrowserTitle_Event(this.UpdateTitle_EventHandler);
			tmpSession.RequestLocalizedText_Event-=new CSessionInformation.delegateRequestLocalizedText_Event(this.getLocalizedTextFromArray);
			tmpSession.UpdateBackButtonState_Event-=new CSessionInformation.delegateUpdateBackButtonState_Event(this.UpdateBackButtonState_EventHandler);
			tmpSession.UpdateForwardButtonState_Event-=new CSessionInformation.delegateUpdateForwardButtonState_Event(this.UpdateForwardButtonState_EventHandler);
			tmpSession.UpdateStopButtonState_Event-=new CSessionInformation.delegateUpdateStopButtonState_Event(this.UpdateStopButtonState_EventHandler);
			tmpSession.UpdateRefreshButtonState_Event-=new CSessionInformation.delegateUpdateRefreshButtonState_Event(this.UpdateRefreshButtonState_EventHandler);
			tmpSession.UpdateHomeButtonState_Event-=new CSessionInformation.delegateUpdateHomeButtonState_Event(this.UpdateHomeButtonState_EventHandler);
			tmpSession.UpdateSearchButtonState_Event-=new CSessionInformation.delegateUpdateSearchButtonState_Event(this.UpdateSearchButtonState_EventHandler);
			tmpSession.UpdatePrintButtonState_Event-=new CSessionInformation.delegateUpdatePrintButtonState_Event(this.UpdatePrintButtonState_EventHandler);
			tmpSession.UpdateSendButtonState_Event-=new CSessionInformation.delegateUpdateSendButtonState_Event(this.UpdateSendButtonState_EventHandler);
			tmpSession.UpdateFollowButtonState_Event-=new CSessionInformation.delegateUpdateFollowButtonState_Event(this.UpdateFollowButtonState_EventHandler);
			tmpSession.UpdateSettingsButtonState_Event-=new CSessionInformation.delegateUpdateSettingsButtonState_Event(this.UpdateSettingsButtonState_EventHandler);
			tmpSession.AddURLToAddressComboBox_Event-=new CSessionInformation.delegateAddURLToAddressComboBox_Event(this.AddUrlToAddressComboBox_EventHandler);
			tmpSession.RequestAddressComboBoxText_Event-=new CSessionInformation.delegateRequestAddressComboBoxText_Event(this.RequestAddressComboBoxText_EventHandler);
			tmpSession.SetAddressComboBoxText_Event-=new CSessionInformation.delegateSetAddressComboBoxText_Event(this.SetAddressComboBoxText_EventHandler);
			tmpSession.UnFocusAddressComboBox_Event-=new CSessionInformation.delegateUnFocusAddressComboBox_Event(this.UnFocusAddressComboBox_EventHandler);
			tmpSession.SendCommandListToSession_Event-=new CSessionInformation.delegateSendCommandListToSession_Event(this.SendCommandListToSession);
			tmpSession.WriteLog_Event-=new CSessionInformation.delegateWriteLog_Event(this.WriteLog);
			tmpSession.SendElementToSession_Event-=new CSessionInformation.delegateSendElementToSession_Event(this.SendElementToSession_Event);
			tmpSession.SendElementToAll_Event-=new CSessionInformation.delegateSendElementToAll_Event(this.SendElementToAll_Event);
			GC.KeepAlive(this);
		}

		/// <summary>
		/// Session callback: enables or disables Back on the toolbar and in the Go menu together.
		/// </summary>
		private void UpdateBackButtonState_EventHandler(Boolean aValue)
		{
			ToolBarButtonsBackButton.Enabled=aValue;
			MenuItemBack.Enabled=aValue;
			GC.KeepAlive(this);
		}

		/// <summary>
		/// Session callback: keeps the Forward toolbar button and menu item in step.
		/// </summary>
		private void UpdateForwardButtonState_EventHandler(Boolean aValue)
		{
			ToolBarButtonsForwardButton.Enabled=aValue;
			MenuItemForward.Enabled=aValue;
			GC.KeepAlive(this);
		}

		/// <summary>
		/// Session callback: keeps the Stop toolbar button and menu item in step.
		/// </summary>
		private void UpdateStopButtonState_EventHandler(Boolean aValue)
		{
			ToolBarButtonsStopButton.Enabled=aValue;
			MenuItemStop.Enabled=aValue;
			GC.KeepAlive(this);
		}

		/// <summary>
		/// Session callback: keeps the Refresh toolbar button and menu item in step.
		/// </summary>
		private void UpdateRefreshButtonState_EventHandler(Boolean aValue)
		{
			ToolBarButtonsRefreshButton.Enabled=aValue;
			MenuItemRefresh.Enabled=aValue;
			GC.KeepAlive(this);
		}

		/// <summary>
		/// Session callback: keeps the Home toolbar button and menu item in step.
		/// </summary>
		private void UpdateHomeButtonState_EventHandler(Boolean aValue)
		{
			ToolBarButtonsHomeButton.Enabled=aValue;
			MenuItemHome.Enabled=aValue;
			GC.KeepAlive(this);
		}

		/// <summary>
		/// Session callback: keeps the Search toolbar button and menu item in step.
		/// </summary>
		private void UpdateSearchButtonState_EventHandler(Boolean aValue)
		{
			ToolBarButtonsSearchButton.Enabled=aValue;
			MenuItemSearch.Enabled=aValue;
			GC.KeepAlive(this);
		}

		/// <summary>
		/// Session callback: keeps the Print toolbar button and menu item in step.
		/// </summary>
		private void UpdatePrintButtonState_EventHandler(Boolean aValue)
		{
			ToolBarButtonsPrintButton.Enabled=aValue;
			MenuItemPrint.Enabled=aValue;
			GC.KeepAlive(this);
		}

		/// <summary>
		/// Session callback: Send has no menu item, so only the toolbar button changes.
		/// </summary>
		private void UpdateSendButtonState_EventHandler(Boolean aValue)
		{
			ToolBarButtonsSendButton.Enabled=aValue;
			GC.KeepAlive(this);
		}

		/// <summary>
		/// Session callback for the Follow toolbar button only.
		/// </summary>
		private void UpdateFollowButtonState_EventHandler(Boolean aValue)
		{
			ToolBarButtonsFollowButton.Enabled=aValue;
			GC.KeepAlive(this);
		}

		/// <summary>
		/// Session callback for the Settings toolbar button only.
		/// </summary>
		private void UpdateSettingsButtonState_EventHandler(Boolean aValue)
		{
			ToolBarButtonsSettingsButton.Enabled=aValue;
			GC.KeepAlive(this);
		}
		
		/// <summary>
		/// Adds a non-empty URL to the drop-down unless it is already there; the combo box is
		/// Sorted, so the item lands in alphabetical position.
		/// </summary>
		private void AddUrlToAddressComboBox_EventHandler(String aUrl)
		{
			if(!comboBoxAddress.Items.Contains(aUrl) && aUrl.Length > 0)
			{
				comboBoxAddress.Items.Add(aUrl);
			}
			
			GC.KeepAlive(this);
		}

		/// <summary>
		/// Session callback returning the current address text.
		/// </summary>
		private String RequestAddressComboBoxText_EventHandler()
		{
			String tmpStr = comboBoxAddress.Text;
			GC.KeepAlive(this);
			return tmpStr;
		}

		/// <summary>
		/// Session callback that sets the address text, which can raise SelectedIndexChanged on the
		/// combo box.
		/// </summary>
		private void SetAddressComboBoxText_EventHandler(String aURL)
		{
			comboBoxAddress.Text=aURL;
			GC.KeepAlive(this);
		}

		/// <summary>
		/// Session callback enabling or disabling the address box.
		/// </summary>
		private void SetComboBoxAddressState_EventHandler(Boolean aValue)
		{
			comboBoxAddress.Enabled = aValue;
			GC.KeepAlive(this);
		}

		/// <summary>
		/// Moves keyboard focus from the address box to the active session's browser when that
		/// browser can take focus.
		/// </summary>
		private void UnFocusAddressComboBox_EventHandler()
		{
			int i;
			for(i=0;i<sessionList.Count;i++)
			{
				if(((CSessionInformation)sessionList[i]).GetSessionName().CompareTo(activeSessionName) == 0)
				{
					if(((CSessionInformation)sessionList[i]).GetBrowser().CanFocus)
					((CSessionInformation)sessionList[i]).GetBrowser().Focus();
				}
			}
			
			GC.KeepAlive(this);
		}

		

		/// <summary>
		/// Prints the page in the active session's browser.
		/// </summary>
		void MenuItemPrint_Click(System.Object sender, System.EventArgs e)
		{
			int i;
			for(i=0;i<sessionList.Count;i++)
			{
				if(((CSessionInformation)sessionList[i]).GetSessionName().CompareTo(activeSessionName) == 0)
				{
					((CSessionInformation)sessionList[i]).GetBrowser().Print();
				}
			}
			GC.KeepAlive(this);
		}
		
		/// <summary>
		/// Session callback that puts the page title into the window caption.
		/// </summary>
		private void UpdateTitle_EventHandler(String aText)
		{
			this.Text=aText;
		}
		
		/// <summary>
		/// Session callback that shows status text in the footer.
		/// </summary>
		private void UpdateStatusBarText_EventHandler(String aText)
		{
			this.StatusBarBrowserFooter.Text=aText;
			GC.KeepAlive(this);
		}
		
		/// <summary>
		/// Lets the user pick a local file, starting in c:\ with an .html filter, and navigates the
		/// active session to it after clearing its navigation-tracking fields; Cancel does nothing.
		/// </summary>
		private void MenuItemOpenFile_Click(object sender, System.EventArgs e)
		{
			int i;
			openFileDialogWebPage.InitialDirectory = "c:\\" ;
			openFileDialogWebPage.Filter = "html files (*.html)|*.html|All files (*.*)|*.*" ;
			if(openFileDialogWebPage.ShowDialog() == DialogResult.OK)
			{
				for(i=0;i<sessionList.Count;++i)
				{
					if(((CSessionInformation)sessionList[i]).GetSessionName().CompareTo(activeSessionName) == 0)
					{
						((CSessionInformation)sessionList[i]).SetBrowserEnabledState(true);
						((CSessionInformation)sessionList[i]).SetTopLevelDisp(null);
						((CSessionInformation)sessionList[i]).SetCurrentURL("");
						((CSessionInformation)sessionList[i]).SetFirstURLLocation("");
						((CSessionInformation)sessionList[i]).SetLocationURL("");
						((CSessionInformation)sessionList[i]).SetRefreshURL("");
						((CSessionInformation)sessionList[i]).SetCanAddFrame(true);
						((CSessionInformation)sessionList[i]).Navigate(openFileDialogWebPage.FileName);
					}
				}
			}
			GC.KeepAlive(this);
		}
		
		/// <summary>
		/// Starts closing the window, which raises Form1_Closing.
		/// </summary>
		private void MenuItemClose_Click(object sender, System.EventArgs e)
		{
			WriteLog("Close program");
			this.Close();
		}

		private void tabControlSessions_TabIndexChanged(object sender, System.EventArgs e)
		{
			WriteLog("tabControlSessions_TabIndexChanged");
		}
		
		/// <summary>
		/// Finds an entry by name, or null. "ALL" is matched by structure, not by name: the first
		/// entry whose classroom object equals its session object.
		/// </summary>
		private CSessionInformation GetSessionObject(String aSessionName)
		{
			int i;
			for(i=0; i<sessionList.Count; ++i)
			{
				if(aSessionName.CompareTo("ALL") == 0)
				{
					if(((CSessionInformation)sessionList[i]).GetClassroomObject().Equals(((CSessionInformation)sessionList[i]).GetSessionObject()))
					{
						return (CSessionInformation)sessionList[i];
					}
				}
				else if(((CSessionInformation)sessionList[i]).GetSessionName().CompareTo(aSessionName) == 0)
				{
					return (CSessionInformation)sessionList[i];
				}
			}
			
			return null;
		}
		
		/// <summary>
		/// Index lookup; an out-of-range index throws from the ArrayList indexer, and an entry of
		/// another type gives null.
		/// </summary>
		private CSessionInformation GetSessionObject(int aSessionIndex)
		{
			CSessionInformation tmpSession = sessionList[aSessionIndex] as CSessionInformation;
			GC.KeepAlive(this);
			return tmpSession;
		}

		/// <summary>
		/// Carries out a toolbar button's action on the session named activeSessionName.
		/// aButtonIndex is the position in ToolBarButtons.Buttons, including separators. The switch
		/// runs once for each entry with that name.
		/// </summary>
		private void HandleToolBarButtonsClick(short aButtonIndex)
		{
			Boolean trueValue = true;
			int j;
			CCommandList tmpCommandList = null;
			int i, ii;
			CCommandList commandList;
			commandList=null;
			ii=0;
			WriteLog("HandleToolBarButtonsClick activeSession: " + activeSessionName);
			for(ii=0;ii<sessionList.Count;ii++)
			{
				if(((CSessionInformation)sessionList[ii]).GetSessionName().CompareTo(activeSessionName) == 0)
				{
					short buttonIndex = aButtonIndex;
                    // The shifted index is what the CToolButton values are compared with; Back, at
                    // collection index 1 after the leading separator, is switched on as 0.
                    buttonIndex--;
                    string name = null;
                    string postd = null;
                    string hdr = null;
                    string furl = null;
                    hdr=null;
                    furl=null;
                    postd=null;
                    name=null;
                    switch (buttonIndex)
                    {
						case (short)CToolButton.r_BackButton:
							((CSessionInformation)sessionList[ii]).SetBrowserEnabledState(true);
							((CSessionInformation)sessionList[ii]).SetTopLevelDisp(null);
							((CSessionInformation)sessionList[ii]).SetCurrentURL("");
							((CSessionInformation)sessionList[ii]).SetFirstURLLocation("");
							((CSessionInformation)sessionList[ii]).SetLocationURL("");
							((CSessionInformation)sessionList[ii]).SetCanAddFrame(true);
							((CSessionInformation)sessionList[ii]).SetStopButtonState(true);
							((CSessionInformation)sessionList[ii]).SetRefreshButtonState(false);
							// Stop is enabled at once because navigation begins; the session's own
							// callbacks update it later.
							this.ToolBarButtonsStopButton.Enabled=true;
							((CSessionInformation)sessionList[ii]).GetBrowser().GoBack();
							break;
						case (short)CToolButton.r_ForwardButton:
							((CSessionInformation)sessionList[ii]).SetBrowserEnabledState(true);
							((CSessionInformation)sessionList[ii]).SetTopLevelDisp(null);
							((CSessionInformation)sessionList[ii]).SetCurrentURL("");
							((CSessionInformation)sessionList[ii]).SetFirstURLLocation("");
							((CSessionInformation)sessionList[ii]).SetLocationURL("");
							((CSessionInformation)sessionList[ii]).SetCanAddFrame(true);
							((CSessionInformation)sessionList[ii]).SetStopButtonState(true);
							((CSessionInformation)sessionList[ii]).SetRefreshButtonState(false);
							this.ToolBarButtonsStopButton.Enabled=true;
							((CSessionInformation)sessionList[ii]).GetBrowser().GoForward();
							break;
						case (short)CToolButton.r_StopButton:
							((CSessionInformation)sessionList[ii]).SetBrowserEnabledState(true);
							((CSessionInformation)sessionList[ii]).SetTopLevelDisp(null);
							((CSessionInformation)sessionList[ii]).SetCurrentURL("");
							((CSessionInformation)sessionList[ii]).SetFirstURLLocation("");
							((CSessionInformation)sessionList[ii]).SetLocationURL("");
							((CSessionInformation)sessionList[ii]).SetCanAddFrame(true);
							((CSessionInformation)sessionList[ii]).SetRefreshURL("");
							((CSessionInformation)sessionList[ii]).SetStopButtonState(false);
							((CSessionInformation)sessionList[ii]).SetRefreshButtonState(true);
							((CSessionInformation)sessionList[ii]).GetBrowser().Stop();
							UpdateToolbarAndMenuItems();
							break;
						// Only runs with a non-empty address; that address is stored as the
						// refresh URL, so the address-box change handler does not start a second
						// navigation.
						case (short)CToolButton.r_RefreshButton:
							if(comboBoxAddress.Text.Length > 0)
							{
								((CSessionInformation)sessionList[ii]).SetFirstURLLocation("");
								((CSessionInformation)sessionList[ii]).SetRefreshURL(comboBoxAddress.Text);
								((CSessionInformation)sessionList[ii]).GetBrowser().Refresh();
							}
							break;
						case (short)CToolButton.r_HomeButton:
							((CSessionInformation)sessionList[ii]).SetBrowserEnabledState(true);
							((CSessionInformation)sessionList[ii]).SetTopLevelDisp(null);
							((CSessionInformation)sessionList[ii]).SetCurrentURL("");
							((CSessionInformation)sessionList[ii]).SetFirstURLLocation("");
							((CSessionInformation)sessionList[ii]).SetLocationURL("");
							((CSessionInformation)sessionList[ii]).SetCanAddFrame(true);
							((CSessionInformation)sessionList[ii]).SetRefreshURL("");
							((CSessionInformation)sessionList[ii]).SetStopButtonState(true);
							this.ToolBarButtonsStopButton.Enabled=true;
							((CSessionInformation)sessionList[ii]).GetBrowser().GoHome();
							break;
						case (short)CToolButton.r_SearchButton:
							((CSessionInformation)sessionList[ii]).SetBrowserEnabledState(true);
							((CSessionInformation)sessionList[ii]).SetTopLevelDisp(null);
							((CSessionInformation)sessionList[ii]).SetCurrentURL("");
							((CSessionInformation)sessionList[ii]).SetFirstURLLocation("");
							((CSessionInformation)sessionList[ii]).SetLocationURL("");
							((CSessionInformation)sessionList[ii]).SetRefreshURL("");
							((CSessionInformation)sessionList[ii]).SetCanAddFrame(true);
							((CSessionInformation)sessionList[ii]).SetStopButtonState(true);
							this.ToolBarButtonsStopButton.Enabled=true;
							((CSessionInformation)sessionList[ii]).GetBrowser().GoSearch();
							break;
						case (short)CToolButton.r_PrintButton:
							((CSessionInformation)sessionList[ii]).GetBrowser().Print();
							break;
						case (short)CToolButton.r_SeparatorButton:
							break;
						// Sends the active session's frame list: clear frames, one CREATEFRAME per
						// frame, then load. When the active session is "ALL" the list goes to the
						// ALL entry, which SendCommandListToSession fans out; otherwise it goes
						// only to that session.
						case (short)CToolButton.r_SendButton:
							//Send filescontaining browser settings, url pos data and post data
							tmpCommandList = new CCommandList();
							name = "";
							postd = "";
							hdr = "";
							furl = "";
							if(activeSessionName.CompareTo("ALL") == 0)
							{
								//if session is ALL -> send only to session all's members
								//DONT SEND SETTINGS to session ALL!!
								tmpCommandList.AddCommand("CLEARFRAMES=1");
								for(i=0;i<(((CSessionInformation)sessionList[ii]).GetFrameList()).Count();i++)
								{
									name = (((CSessionInformation)sessionList[ii]).GetFrameList()).GetFrameName(i);
									furl = (((CSessionInformation)sessionList[ii]).GetFrameList()).GetFrameURL(i);
									postd = (((CSessionInformation)sessionList[ii]).GetFrameList()).GetFramePostData(i);
									hdr = (((CSessionInformation)sessionList[ii]).GetFrameList()).GetFrameHeader(i);
									tmpCommandList.AddCommand("CREATEFRAME",name+"|"+furl+"|"+postd+"|"+hdr);
									name = "";
									postd = "";
									hdr = "";
									furl = "";
								}
								tmpCommandList.AddCommand("LOADFRAMES=1");
								SendCommandListToSession(tmpCommandList,GetSessionObject("ALL").GetClassroomObject(),GetSessionObject("ALL").GetSessionObject());
								tmpCommandList.Dispose();
								tmpCommandList=null;
							}
							else
							{
								tmpCommandList.AddCommand("CLEARFRAMES=1");
								for(i=0;i<(((CSessionInformation)sessionList[ii]).GetFrameList()).Count();i++)
								{
									name = (((CSessionInformation)sessionList[ii]).GetFrameList()).GetFrameName(i);
									furl = (((CSessionInformation)sessionList[ii]).GetFrameList()).GetFrameURL(i);
									postd = (((CSessionInformation)sessionList[ii]).GetFrameList()).GetFramePostData(i);
									hdr = (((CSessionInformation)sessionList[ii]).GetFrameList()).GetFrameHeader(i);
									tmpCommandList.AddCommand("CREATEFRAME",name+"|"+furl+"|"+postd+"|"+hdr);
									name = "";
									postd = "";
									hdr = "";
									furl = "";
								}
								tmpCommandList.AddCommand("LOADFRAMES=1");
								//Send only to session members
								SendCommandListToSession(tmpCommandList,((CSessionInformation)sessionList[ii]).GetClassroomObject(),((CSessionInformation)sessionList[ii]).GetSessionObject());
								tmpCommandList.Dispose();
								tmpCommandList=null;
							}
							break;
						// Toggles follow mode for the active session. i and ii both point at an
						// entry named activeSessionName, the same entry when names are unique. The
						// toolbar is refreshed after the toggle.
						case (short)CToolButton.r_FollowButton:
							commandList = new CCommandList();
							String resname="";
							String frurl="";
							String frpos="";
							String frhdr="";
							for(i=0;i<sessionList.Count;i++)
							{
								if(((CSessionInformation)sessionList[i]).GetSessionName().CompareTo(activeSessionName) == 0)
								{
									//Session followbrowser is enabled when session's followpolicy is false
									//Session followbrowser is assigned to follow session's followpolicy
									//followpolicy = true -> session followbrowser = following
									//followpolicy = false -> session followbrowser = browsing
									if(activeSessionName.CompareTo("ALL") == 0)
									{
										// ALL was following: follow is turned off on every entry
										// and the other sessions' Settings and Follow buttons come
										// back. Settings and follow mode are pushed, then only
										// LOADFRAMES goes to the ALL entry.
										if(((CSessionInformation)sessionList[i]).GetFollowPolicy() == trueValue)
										{
											this.ToolBarButtonsSettingsButton.Enabled=true;
											for(j=0;j<sessionList.Count;j++)
											{
												if(((CSessionInformation)sessionList[j]).GetSessionName().CompareTo("ALL") != 0)
												{
													((CSessionInformation)sessionList[j]).SetSettingsButtonState(true);
													((CSessionInformation)sessionList[j]).SetFollowButtonState(true);
													((CSessionInformation)sessionList[j]).SetFollowPolicy(false);
												}
												((CSessionInformation)sessionList[j]).SetFollowPolicy(false);
											}
											UpdateSessionSettings(((CSessionInformation)sessionList[i]).GetClassroomObject(), ((CSessionInformation)sessionList[ii]).GetSessionObject());
											UpdateSessionFollowPolicy(((CSessionInformation)sessionList[i]).GetClassroomObject(), ((CSessionInformation)sessionList[ii]).GetSessionObject());
											
											
											commandList.AddCommand("LOADFRAMES=1");
											SendCommandListToSession(commandList,GetSessionObject("ALL").GetClassroomObject(),GetSessionObject("ALL").GetSessionObject());
											commandList.Dispose();
											commandList=null;
											
										}
										else
										{
											//Release session all from following mode
											commandList.ClearList();
											// ALL was not following: the other sessions' buttons
											// are disabled and every entry set to follow before
											// the update is pushed.
											this.ToolBarButtonsSettingsButton.Enabled=false;
											for(j=0;j<sessionList.Count;j++)
											{
												if(((CSessionInformation)sessionList[j]).GetSessionName().CompareTo("ALL") != 0)
												{
													((CSessionInformation)sessionList[j]).SetSettingsButtonState(false);
													((CSessionInformation)sessionList[j]).SetFollowButtonState(false);
													((CSessionInformation)sessionList[j]).SetFollowPolicy(true);
												}
												((CSessionInformation)sessionList[j]).SetFollowPolicy(true);
											}
											UpdateSessionSettings(((CSessionInformation)sessionList[i]).GetClassroomObject(), ((CSessionInformation)sessionList[ii]).GetSessionObject());
											UpdateSessionFollowPolicy(((CSessionInformation)sessionList[i]).GetClassroomObject(), ((CSessionInformation)sessionList[ii]).GetSessionObject());
											
											//if all is in follow mode, restore session default urls
											if(((CSessionInformation)sessionList[i]).GetFollowPolicy() == trueValue)
											{
												commandList.AddCommand("CLEARFRAMES=1");
												for(j=0;j<(((CSessionInformation)sessionList[i]).GetFrameList()).Count();j++)
												{
													resname = (((CSessionInformation)sessionList[i]).GetFrameList()).GetFrameName(j);
													frurl = (((CSessionInformation)sessionList[i]).GetFrameList()).GetFrameURL(j);
													frpos = (((CSessionInformation)sessionList[i]).GetFrameList()).GetFramePostData(j);
													frhdr = (((CSessionInformation)sessionList[i]).GetFrameList()).GetFrameHeader(j);
													commandList.AddCommand("CREATEFRAME",resname+"|"+frurl+"|"+frpos+"|"+frhdr);
													resname = "";
													frurl = "";
													frpos = "";
													frhdr = "";
												}
												commandList.AddCommand("LOADFRAMES=1");
												SendCommandListToSession(commandList,GetSessionObject("ALL").GetClassroomObject(),GetSessionObject("ALL").GetSessionObject());
												commandList.Dispose();
												commandList=null;
											}
											else
											{
												commandList.AddCommand("LOADFRAMES=1");
												SendCommandListToSession(commandList,GetSessionObject("ALL").GetClassroomObject(),GetSessionObject("ALL").GetSessionObject());
												commandList.Dispose();
												commandList=null;
											}
										}
									}
									else
									{
										//Normal session follow mode releasing, allow browsing
										
										//If session's followpolicy is true -> turn it to false
										if(((CSessionInformation)sessionList[i]).GetFollowPolicy() == trueValue)
										{
											this.ToolBarButtonsSettingsButton.Enabled=true;
											((CSessionInformation)sessionList[i]).SetFollowPolicy(false);
											UpdateSessionSettings(((CSessionInformation)sessionList[ii]).GetClassroomObject(),((CSessionInformation)sessionList[ii]).GetSessionObject());
											UpdateSessionFollowPolicy(((CSessionInformation)sessionList[ii]).GetClassroomObject(),((CSessionInformation)sessionList[ii]).GetSessionObject());
											commandList.AddCommand("LOADFRAMES=1");
											SendCommandListToSession(commandList,((CSessionInformation)sessionList[ii]).GetClassroomObject(),((CSessionInformation)sessionList[ii]).GetSessionObject());
											commandList.Dispose();
											commandList=null;
										}
										else
										{
											//If session's followpolicy is false -> turn it to true
											this.ToolBarButtonsSettingsButton.Enabled=false;
											((CSessionInformation)sessionList[i]).SetFollowPolicy(true);
											UpdateSessionSettings(((CSessionInformation)sessionList[ii]).GetClassroomObject(),((CSessionInformation)sessionList[ii]).GetSessionObject());
											UpdateSessionFollowPolicy(((CSessionInformation)sessionList[ii]).GetClassroomObject(),((CSessionInformation)sessionList[ii]).GetSessionObject());

											//Send commands

											//Send pos. dat and post data, clear frames -> following comes obviously - simple
											commandList.AddCommand("CLEARFRAMES=1");
											for(j=0;j<(((CSessionInformation)sessionList[ii]).GetFrameList()).Count();j++)
											{
												resname = (((CSessionInformation)sessionList[i]).GetFrameList()).GetFrameName(j);
												frurl = (((CSessionInformation)sessionList[i]).GetFrameList()).GetFrameURL(j);
												frpos = (((CSessionInformation)sessionList[i]).GetFrameList()).GetFramePostData(j);
												frhdr = (((CSessionInformation)sessionList[i]).GetFrameList()).GetFrameHeader(j);
												commandList.AddCommand("CREATEFRAME",resname+"|"+frurl+"|"+frpos+"|"+frhdr);
												resname = "";
												frurl = "";
												frpos = "";
												frhdr = "";
											}
											commandList.AddCommand("LOADFRAMES=1");
											SendCommandListToSession(commandList,((CSessionInformation)sessionList[i]).GetClassroomObject(),((CSessionInformation)sessionList[i]).GetSessionObject());
											commandList.Dispose();
											commandList=null;
										}
									}
								}
							}
							WriteLog("HandleToolBarButtonsClick: UpdateToolbarAndMenuItems");
							UpdateToolbarAndMenuItems();
							break;
						case (short)CToolButton.r_SeparatorTwoButton:
							break;
						// Opens the shared settings dialog preset with the session's values. OK
						// stores them and pushes them to the session's clients. Cancel puts the
						// checkboxes back to their earlier values, because the same dialog object
						// is reused for every session.
						case (short)CToolButton.r_SettingsButton:
							Boolean previousShowToolbarState = false;
							Boolean previousDenyPopUpWindowState = false;
							Boolean previousSuppressJavaScriptState = false;
							previousDenyPopUpWindowState = (sessionList[ii] as CSessionInformation).GetDenyPopUpWindow();
							previousShowToolbarState = (sessionList[ii] as CSessionInformation).GetShowToolBar();
							previousSuppressJavaScriptState = (sessionList[ii] as CSessionInformation).GetSuppressJavaScriptErrors();
							settingsForm.checkBoxPopUp.Checked = (sessionList[ii] as CSessionInformation).GetDenyPopUpWindow();
							settingsForm.checkBoxToolbar.Checked = (sessionList[ii] as CSessionInformation).GetShowToolBar();
							settingsForm.checkBoxSuppressError.Checked = (sessionList[ii] as CSessionInformation).GetSuppressJavaScriptErrors();
							if(settingsForm.ShowDialog(this) == DialogResult.OK)
							{
								(sessionList[ii] as CSessionInformation).SetDenyPopUpWindow(settingsForm.checkBoxPopUp.Checked);
								(sessionList[ii] as CSessionInformation).SetShowToolBar(settingsForm.checkBoxToolbar.Checked);
								(sessionList[ii] as CSessionInformation).SetSuppressJavaScriptErrors(settingsForm.checkBoxSuppressError.Checked);
                                UpdateSessionSettings(GetSessionObject(ii).GetClassroomObject(), GetSessionObject(ii).GetSessionObject());
							}
							else
							{
								settingsForm.checkBoxPopUp.Checked = previousDenyPopUpWindowState;
								settingsForm.checkBoxToolbar.Checked = previousShowToolbarState;
								settingsForm.checkBoxSuppressError.Checked = previousSuppressJavaScriptState;
							}
							break;
                        default:
                            break;
                    }
                }
            }
            GC.KeepAlive(this);
		}

		/// <summary>
		/// Copies the active session's button states onto the toolbar. Stop and Refresh are hidden
		/// in the menu rather than disabled, and Settings is disabled while the session is in
		/// follow mode.
		/// </summary>
		private void UpdateToolbarAndMenuItems()
		{
			Boolean trueValue = true;
			int i;
			for(i=0;i<sessionList.Count;i++)
			{
				if(((CSessionInformation)sessionList[i]).GetSessionName().CompareTo(activeSessionName) == 0)
				{
					this.ToolBarButtonsStopButton.Enabled=((CSessionInformation)sessionList[i]).GetStopButtonState();
					this.ToolBarButtonsRefreshButton.Enabled=((CSessionInformation)sessionList[i]).GetRefreshButtonState();
					this.ToolBarButtonsFollowButton.Enabled=((CSessionInformation)sessionList[i]).GetFollowButtonState();
					this.MenuItemStop.Visible=((CSessionInformation)sessionList[i]).GetStopButtonState();
					this.MenuItemRefresh.Visible=((CSessionInformation)sessionList[i]).GetRefreshButtonState();
					if (((CSessionInformation)sessionList[i]).GetFollowPolicy() == trueValue)
					{
						this.ToolBarButtonsSettingsButton.Enabled=false;
						this.ToolBarButtonsFollowButton.Pushed=true;
					}
					else
					{
						this.ToolBarButtonsSettingsButton.Enabled=true;
						this.ToolBarButtonsFollowButton.Pushed=false;
					}
				}
			}
			GC.KeepAlive(this);
		}
		
		/// <summary>
		/// Sends SETFOLLOWMODE=1 or 0 to match the follow policy of the entry matching both
		/// objects. For the ALL-style entry, where classroom equals session, the target comes from
		/// GetSessionObject("ALL"); otherwise it is the entry itself. Exceptions are shown and
		/// logged.
		/// </summary>
		public void UpdateSessionFollowPolicy(Object aClassroom,Object aSession)
		{
			Boolean trueValue = true;
			int i;
			CCommandList tmpCommandList = null;
			Exception e = null;
			WriteLog("UpdateSessionFollowPolicy starts " + aSession);
			try
			{
				tmpCommandList = new CCommandList();
				for(i=0;i<sessionList.Count;i++)
				{
					if(((CSessionInformation)sessionList[i]).GetClassroomObject().Equals(aClassroom) && ((CSessionInformation)sessionList[i]).GetSessionObject().Equals(aSession))
					{
						if(aClassroom.Equals(aSession))
						{
							if(((CSessionInformation)sessionList[i]).GetFollowPolicy() == trueValue)
							{
								WriteLog("Follow policy is true for session " + ((CSessionInformation)sessionList[i]).GetSessionName());
								tmpCommandList.AddCommand("SETFOLLOWMODE=1");
							}
							else
							{
								WriteLog("Follow policy is false for session " + ((CSessionInformation)sessionList[i]).GetSessionName());
								tmpCommandList.AddCommand("SETFOLLOWMODE=0");
							}
							WriteLog("Follow policy sent to session " + ((CSessionInformation)sessionList[i]).GetSessionName());
							SendCommandListToSession(tmpCommandList,GetSessionObject("ALL").GetClassroomObject(),GetSessionObject("ALL").GetSessionObject());
							tmpCommandList.Dispose();
							tmpCommandList=null;
						}
						else
						{
							if(((CSessionInformation)sessionList[i]).GetFollowPolicy() == trueValue)
							{
								WriteLog("Follow policy is true for session " + ((CSessionInformation)sessionList[i]).GetSessionName());
								tmpCommandList.AddCommand("SETFOLLOWMODE=1");
							}
							else
							{
								WriteLog("Follow policy is false for session " + ((CSessionInformation)sessionList[i]).GetSessionName());
								tmpCommandList.AddCommand("SETFOLLOWMODE=0");
							}
							WriteLog("Follow policy sent to session " + ((CSessionInformation)sessionList[i]).GetSessionName());
							SendCommandListToSession(tmpCommandList,((CSessionInformation)sessionList[i]).GetClassroomObject(),((CSessionInformation)sessionList[i]).GetSessionObject());
							tmpCommandList.Dispose();
							tmpCommandList=null;
						}
					}
				}
			}
			catch(Exception ee)
			{
				e = ee;
				MessageBox.Show(e.ToString(),"System exception");
				WriteLog("UpdateSessionFollowPolicy exception: " + e.ToString());
			}
			GC.KeepAlive(this);
		}
		//===================================================================================
		//===================================================================================
	
		//=======================MENU HANDLERS=================================
		private void ToolBarButtons_ButtonClick(object sender, System.Windows.Forms.ToolBarButtonClickEventArgs e)
		{
			// The index passed on includes separators; HandleToolBarButtonsClick shifts it by one.
			HandleToolBarButtonsClick((short)this.ToolBarButtons.Buttons.IndexOf(e.Button));
			GC.KeepAlive(this);
		}
		
		/// <summary>
		/// Shows or hides the button toolbar, address bar, address box and label together, and
		/// flips the menu check mark to match.
		/// </summary>
		private void MenuItemToolbar_Click(object sender, System.EventArgs e)
		{
			Boolean trueValue = true;
			if(MenuItemToolbar.Checked == trueValue)
			{
				MenuItemToolbar.Checked = false;
				ToolBarButtons.Visible = false;
				ToolBarAddress.Visible = false;
				comboBoxAddress.Visible = false;
				LabelAddress.Visible = false;
			}
			else
			{
				MenuItemToolbar.Checked = true;
				ToolBarButtons.Visible = true;
				ToolBarAddress.Visible = true;
				comboBoxAddress.Visible = true;
				LabelAddress.Visible = true;
			}
			GC.KeepAlive(this);
		}
		
		/// <summary>
		/// Shows or hides the status bar and flips the menu check mark to match.
		/// </summary>
		private void MenuItemStatusbar_Click(object sender, System.EventArgs e)
		{
			Boolean trueValue = true;
			if(MenuItemStatusbar.Checked == trueValue)
			{
				MenuItemStatusbar.Checked = false;
				StatusBarBrowserFooter.Visible = false;
			}
			else
			{
				MenuItemStatusbar.Checked = true;
				StatusBarBrowserFooter.Visible = true;
			}
			GC.KeepAlive(this);
		}

		/// <summary>
		/// Same effect as the toolbar Back button: clears navigation-tracking fields, marks Stop
		/// available and Refresh unavailable, then goes back in the active session.
		/// </summary>
		private void MenuItemBack_Click(object sender, System.EventArgs e)
		{
			int i;
			for(i=0;i<sessionList.Count;i++)
			{
				if(((CSessionInformation)sessionList[i]).GetSessionName().CompareTo(activeSessionName) == 0)
				{
					((CSessionInformation)sessionList[i]).SetBrowserEnabledState(true);
					((CSessionInformation)sessionList[i]).SetTopLevelDisp(null);
					((CSessionInformation)sessionList[i]).SetCurrentURL("");
					((CSessionInformation)sessionList[i]).SetFirstURLLocation("");
					((CSessionInformation)sessionList[i]).SetLocationURL("");
					((CSessionInformation)sessionList[i]).SetRefreshURL("");
					((CSessionInformation)sessionList[i]).SetCanAddFrame(true);
					((CSessionInformation)sessionList[i]).SetStopButtonState(true);
					((CSessionInformation)sessionList[i]).SetRefreshButtonState(false);
					((CSessionInformation)sessionList[i]).SetRefreshURL("");
					this.ToolBarButtonsStopButton.Enabled=true;
					((CSessionInformation)sessionList[i]).GetBrowser().GoBack();
				}
			}
			GC.KeepAlive(this);
		}
		
		/// <summary>
		/// Same effect as the toolbar Forward button, for the active session.
		/// </summary>
		private void MenuItemForward_Click(object sender, System.EventArgs e)
		{
			int i;
			for(i=0;i<sessionList.Count;i++)
			{
				if(((CSessionInformation)sessionList[i]).GetSessionName().CompareTo(activeSessionName) == 0)
				{
					((CSessionInformation)sessionList[i]).SetBrowserEnabledState(true);
					((CSessionInformation)sessionList[i]).SetTopLevelDisp(null);
					((CSessionInformation)sessionList[i]).SetCurrentURL("");
					((CSessionInformation)sessionList[i]).SetFirstURLLocation("");
					((CSessionInformation)sessionList[i]).SetLocationURL("");
					((CSessionInformation)sessionList[i]).SetRefreshURL("");
					((CSessionInformation)sessionList[i]).SetCanAddFrame(true);
					((CSessionInformation)sessionList[i]).SetStopButtonState(true);
					((CSessionInformation)sessionList[i]).SetRefreshButtonState(false);
					((CSessionInformation)sessionList[i]).SetRefreshURL("");
					this.ToolBarButtonsStopButton.Enabled=true;
					((CSessionInformation)sessionList[i]).GetBrowser().GoForward();
				}
			}

			GC.KeepAlive(this);
		}

		/// <summary>
		/// Same effect as the toolbar Home button, for the active session.
		/// </summary>
		private void MenuItemHome_Click(object sender, System.EventArgs e)
		{
			int i;
			for(i=0;i<sessionList.Count;i++)
			{
				if(((CSessionInformation)sessionList[i]).GetSessionName().CompareTo(activeSessionName) == 0)
				{
					((CSessionInformation)sessionList[i]).SetBrowserEnabledState(true);
					((CSessionInformation)sessionList[i]).SetTopLevelDisp(null);
					((CSessionInformation)sessionList[i]).SetCurrentURL("");
					((CSessionInformation)sessionList[i]).SetFirstURLLocation("");
					((CSessionInformation)sessionList[i]).SetLocationURL("");
					((CSessionInformation)sessionList[i]).SetRefreshURL("");
					((CSessionInformation)sessionList[i]).SetCanAddFrame(true);
					((CSessionInformation)sessionList[i]).SetRefreshURL("");
					((CSessionInformation)sessionList[i]).SetStopButtonState(true);
					this.ToolBarButtonsStopButton.Enabled=true;
					((CSessionInformation)sessionList[i]).GetBrowser().GoHome();
				}
			}
			GC.KeepAlive(this);
		}

		/// <summary>
		/// Shows the overflow menu at the mouse position. The point is converted to form client
		/// coordinates, which match the toolbar's because the toolbar sits at (0,0) on the form.
		/// </summary>
		private void contMenu_Click(System.Object sender, System.EventArgs e)
		{
			Cursor tmpCursor = this.Cursor;
			tmpCursor = Cursor.Current;
			Point mouseLocation = Cursor.Position;
			Point clientMouseLocation;
			clientMouseLocation = this.PointToClient(mouseLocation);
			contextMenuHiddenButtons.Show(ToolBarButtons,clientMouseLocation);
			GC.KeepAlive(this);
		}

		/// <summary>
		/// Collects the push buttons whose right edge, X plus ButtonSize.Width, passes the outer
		/// form width, and lists them in the overflow menu. The overflow button is shown only when
		/// there are any. Example: width 70 at X 560 on a 600-wide form gives 630, so the button is
		/// listed.
		/// </summary>
		private void SetContextMenuHiddenButtonsItems()
		{
			int j, i;
			ToolBarButton tmpTButton;
			MenuItem[] menuDropItems;
			tmpTButton = null;
			menuDropItems = null;
			ToolBar.ToolBarButtonCollection tmpCollection = null;
			tmpTButton = null;
			menuDropItems = null;
			int buttonWidth = this.ToolBarButtons.ButtonSize.Width;
			int myFormWidth = this.Size.Width;
			int buttonXPosition;
			ToolBarButtonStyle tbstyle;
			Boolean needButton;
			needButton=false;
			lostToolBarButtons = new ArrayList();
			contextMenuHiddenButtons.MenuItems.Clear();
			tmpCollection=ToolBarButtons.Buttons;
			for(i=0;i<tmpCollection.Count;i++)
			{
				tmpTButton=tmpCollection[i];
				buttonXPosition=(tmpTButton.Rectangle.X);
				tbstyle=tmpTButton.Style;
				if((buttonXPosition+buttonWidth>myFormWidth)&&(tbstyle==ToolBarButtonStyle.PushButton))
				{
					needButton=true;
					lostToolBarButtons.Add(tmpTButton);
				}
			}
			// An empty array when nothing overflows, so the cleared menu stays empty.
			menuDropItems=new MenuItem[lostToolBarButtons.Count];
			for(j=0; j<lostToolBarButtons.Count; j++)
			{
				menuDropItems[j]=createToolDropMenuItem((lostToolBarButtons[j] as ToolBarButton).Text);
			}
			contextMenuHiddenButtons.MenuItems.AddRange(menuDropItems);
			this.buttonHiddenToolBarButtons.Visible=needButton;
			GC.KeepAlive(this);
		}

		/// <summary>
		/// Builds one overflow-menu entry that carries the button's text; the click is routed to
		/// toolbarDropDown_Click.
		/// </summary>
		private MenuItem createToolDropMenuItem(String fname)
		{
			MenuItem retval = null;
			retval=new MenuItem();
			retval.Text=fname;
			retval.Click+=new EventHandler(this.toolbarDropDown_Click);
			GC.KeepAlive(this);
			return retval;
		}

		/// <summary>
		/// Same overflow calculation as SetContextMenuHiddenButtonsItems; Form1_Resize calls it so
		/// the overflow menu follows the window width.
		/// </summary>
		private void SetContextMenuItems()
		{
			int j, i;
			ToolBarButton tmpTButton;
			MenuItem[] menuDropItems;
			tmpTButton = null;
			menuDropItems = null;
			ToolBar.ToolBarButtonCollection tmpCollection = null;
			tmpTButton = null;
			menuDropItems = null;
			int buttonWidth = this.ToolBarButtons.ButtonSize.Width;
			int myFormWidth = this.Size.Width;
			int buttonXPosition;
			ToolBarButtonStyle tbstyle;
			Boolean isTbarButton;
			Boolean needButton;
			needButton=false;
			lostToolBarButtons = new ArrayList();
			contextMenuHiddenButtons.MenuItems.Clear();
			tmpCollection=ToolBarButtons.Buttons;
			for(i=0;i<tmpCollection.Count;i++)
			{
				tmpTButton=tmpCollection[i];
				buttonXPosition=(tmpTButton.Rectangle.X);
				tbstyle=tmpTButton.Style;
				if(tbstyle == ToolBarButtonStyle.PushButton)
				{
					isTbarButton = true;
				}
				else
				{
					isTbarButton = false;
				}
				// Separators never enter the overflow list, only push buttons.
				if((buttonXPosition+buttonWidth>myFormWidth)&&(isTbarButton))
				{
					needButton=true;
					lostToolBarButtons.Add(tmpTButton);
				}
			}
			menuDropItems=new MenuItem[lostToolBarButtons.Count];
			for(j=0; j<lostToolBarButtons.Count; j++)
			{
				menuDropItems[j]=createToolDropMenuItem((lostToolBarButtons[j] as ToolBarButton).Text);
			}
			contextMenuHiddenButtons.MenuItems.AddRange(menuDropItems);
			this.buttonHiddenToolBarButtons.Visible=needButton;
			GC.KeepAlive(this);
		}
		
		/// <summary>
		/// Finds the overflowed button whose text equals the clicked item's text and runs its
		/// action with its collection index. When two buttons share a text, the first in
		/// lostToolBarButtons wins.
		/// </summary>
		private void toolbarDropDown_Click(object sender, System.EventArgs e)
		{
			int i;
			String tmpMenuItemType;
			String tmpToolButtonsItemName;
			tmpMenuItemType=null;
			tmpToolButtonsItemName=null;
			tmpMenuItemType=sender.GetType().ToString();
			// Compares the exact runtime type name, so a subclass of MenuItem would not match.
			Boolean ismenuItem = tmpMenuItemType.Equals("System.Windows.Forms.MenuItem");
			tmpToolButtonsItemName=(sender as MenuItem).Text;
			if(ismenuItem)
			{
				for(i=0;i<this.lostToolBarButtons.Count;i++)
				{
					tmpMenuItemType=(lostToolBarButtons[i] as ToolBarButton).Text;
					if(tmpToolButtonsItemName.Equals(tmpMenuItemType))
					{
						int indexnumber=ToolBarButtons.Buttons.IndexOf(lostToolBarButtons[i] as ToolBarButton);
						this.HandleToolBarButtonsClick((short)indexnumber);
						break;
					}
				}
			}
		}
		
		private void MenuItemSearch_Click(object sender, System.EventArgs e)
		{
			int i;
			for(i=0;i<sessionList.Count;i++)
			{
				if(((CSessionInformation)sessionList[i]).GetSessionName().CompareTo(activeSessionName) == 0)
				{
					((CSessionInformation)sessionList[i]).SetBrowserEnabledState(true);
					((CSessionInformation)sessionList[i]).SetTopLevelDisp(null);
					((CSessionInformation)sessionList[i]).SetCurrentURL("");
					((CSessionInformation)sessionList[i]).SetFirstURLLocation("");
					((CSessionInformation)sessionList[i]).SetLocationURL("");
					((CSessionInformation)sessionList[i]).SetRefreshURL("");
					((CSessionInformation)sessionList[i]).SetCanAddFrame(true);
					((CSessionInformation)sessionList[i]).SetRefreshURL("");
					((CSessionInformation)sessionList[i]).SetStopButtonState(true);
					this.ToolBarButtonsStopButton.Enabled=true;
					((CSessionInformation)sessionList[i]).GetBrowser().GoSearch();
				}
			}
			GC.KeepAlive(this);
		}

		/// <summary>
		/// Shows the about dialog modally; its menu item is hidden in InitializeComponent.
		/// </summary>
		private void MenuItemAbout_Click(object sender, System.EventArgs e)
		{
			aboutForm.ShowDialog(this);
		}
		//=====================================================================
		
		private void Form1_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			// Set all sessions follow default values
			Boolean defaultValue = false;
			// Before disconnecting, every entry is set to not follow, popups allowed and toolbar
			// shown, using the _NoSave setters. These settings are pushed to clients first, so
			// they arrive before the connection stops.
			WriteLog("FormClosing Resetting session settings");
			for(int i=0;i<sessionList.Count;++i)
			{
				(sessionList[i] as CSessionInformation).SetFollowPolicy(false);
				(sessionList[i] as CSessionInformation).SetDenyPopUpWindow_NoSave(defaultValue);
				(sessionList[i] as CSessionInformation).SetShowToolBar_NoSave(!defaultValue);
				UpdateSessionSettings(GetSessionObject(i).GetClassroomObject(),GetSessionObject(i).GetSessionObject());
				UpdateSessionFollowPolicy(GetSessionObject(i).GetClassroomObject(),GetSessionObject(i).GetSessionObject());
			}

			WriteLog("FormClosing Disconnecting from CMC");

			// The connection is stopped, disposed if it implements IDisposable, and cleared so it
			// is released only once.
			if(cmcConnection != null)
			{
				cmcConnection.Stop(15, null,null);
				
				if(cmcConnection is IDisposable)
					(cmcConnection as IDisposable).Dispose();
				cmcConnection = null;
			}
			
			WriteLog("FormClosing end");
		}

		private void Form1_Resize(object sender, System.EventArgs e)
		{
			// Recomputes which toolbar buttons overflow at the new width.
			SetContextMenuItems();
			this.comboBoxAddress.Width = this.Width - 80;
			this.tabControlSessions.Width = this.Width - 8;
			int myHeight;
			int myWidth;
			myHeight = this.ToolBarButtons.Height;
			myWidth = this.ToolBarAddress.Height;
			int myWidth2;
			myWidth2 = this.StatusBarBrowserFooter.Height;
			// The tab area fills what is left of the form height. Example: height 600 with toolbar
			// 42, address bar 31 and status bar 22 gives 600-42-31-22-54 = 451.
			this.tabControlSessions.Height=this.Height-myHeight-myWidth-myWidth2-54;
			GC.KeepAlive(this);
		}

		/// <summary>
		/// Serializes the list's command ArrayList with BinaryFormatter and sends it to one user.
		/// Returns 0, or -1 after a shown exception; no send happens when serialization throws.
		/// </summary>
		private int SendCommandListToSingleClient(Object classroom, Object user, CCommandList aCommandList)
		{
			int retval=-1;
			Exception e = null;
			BinaryFormatter oStream = null;
			MemoryStream bArrayOutputStream = null;
			oStream = null;
			int cmcMsgID;
			byte[] serialisedData = null;
			e = null;
			retval = -1;
			cmcMsgID = 14;
			WriteLog("SendCommandListToSingleClient");
			try
			{
				bArrayOutputStream = new MemoryStream();
				oStream = null;
				oStream = new BinaryFormatter();
				oStream.Serialize(bArrayOutputStream,aCommandList.GetCommandList());
				serialisedData = bArrayOutputStream.GetBuffer();
				cmcConnection.PassData(serialisedData,cmcMsgID,classroom,user);
				retval = 0;
			}
			catch(Exception ex)
			{
				e = ex;
				retval = -1;
				MessageBox.Show(e.ToString(),"System exception");
				WriteLog("SendCommandListToSingleClient Exception: " + e.ToString());
			}
			
			return retval;
		}

		/// <summary>
		/// Serializes a command list and sends it. For an ALL target, where classroom equals
		/// session, it sends once per entry in sessionList. For any other target it sends to each
		/// matching entry. Returns 0, or -1 after a shown exception.
		/// </summary>
		private int SendCommandListToSession(CCommandList aCommandList, Object aClassroom, Object aSession)
		{
			int i;
			ArrayList commandList;
			int retval=-1;
			Exception e = null;
			CCommandList clist;
			MemoryStream bArrayOutputStream;
			BinaryFormatter oStream;
			byte[] serialisedData;
			commandList=null;
			clist=null;
			bArrayOutputStream=null;
			oStream=null;
			serialisedData=null;
			e = null;
			retval = -1;
			try
			{
				WriteLog("SendCommandListToSession : " + aSession);
				commandList=aCommandList.GetCommandList();
				clist=new CCommandList();
				bArrayOutputStream=null;
				oStream=null;
				oStream=new BinaryFormatter();
				serialisedData=null;
				if(aClassroom.Equals(aSession))
				{
					for(int j=0;j<sessionList.Count;j++)
					{
						// Each round appends to clist a shallow copy of the commands and a
						// SESSIONNUM command naming that entry's session object, then sends to the
						// ALL target.
						clist.AddCommandList(commandList.Clone() as ArrayList);
						clist.AddCommand("SESSIONNUM",GetSessionObject(j).GetSessionObject().ToString());
						bArrayOutputStream = new MemoryStream();
						oStream.Serialize(bArrayOutputStream,clist.GetCommandList());
						serialisedData=bArrayOutputStream.GetBuffer();
						cmcConnection.PassData(serialisedData,14,aClassroom,aSession);
						bArrayOutputStream.Close();
					}
				}
				else
				{
					for (i=0; i<sessionList.Count; ++i)
					{
						if(((CSessionInformation)sessionList[i]).GetClassroomObject().Equals(aClassroom) && ((CSessionInformation)sessionList[i]).GetSessionObject().Equals(aSession))
						{
							// Same append-and-send as the ALL path, done only for entries matching
							// both objects.
							clist.AddCommandList(commandList.Clone() as ArrayList);
							clist.AddCommand("SESSIONNUM",GetSessionObject(i).GetSessionObject().ToString());
							bArrayOutputStream = new MemoryStream();
							oStream.Serialize(bArrayOutputStream,clist.GetCommandList());
							serialisedData=bArrayOutputStream.GetBuffer();
							cmcConnection.PassData(serialisedData,14,aClassroom,aSession);
						}
					}
				}
				if(bArrayOutputStream != null)
					bArrayOutputStream.Close();
				retval = 0;
			}
			catch(Exception ex)
			{
				e = ex;
				MessageBox.Show(e.ToString(),"System exception");
				retval = -1;
				WriteLog("SendCommandListToSession Exception: " + e.ToString());
			}
			
			GC.KeepAlive(this);
			return retval;
		}

		/// <summary>
		/// Opens the help file with its default program when it exists, and otherwise reports that
		/// it is missing.
		/// </summary>
		private void menuItemHelp_Click(object sender, System.EventArgs e)
		{
			String helpFileName = null;
			helpFileName=GetHelpFileName();
			WriteLog("Help file name is defined to be " + helpFileName);
			if(File.Exists(helpFileName))
			{
				System.Diagnostics.Process.Start(helpFileName);
			}
			else
			{
				System.Windows.Forms.MessageBox.Show("Help file not found");
			}
			GC.KeepAlive(this);
		}

		private void menuItemPolicyListBlocked_Click(object sender, System.EventArgs e)
		{
			Exception ee = null;
			try
			{
			}
			catch(Exception ex)
			{
				ee = ex;
				MessageBox.Show(ee.ToString(),"System exception");
				WriteLog("menuItemPolicyListBlocked_Click exception:" + ee.ToString());
			}
			GC.KeepAlive(this);
		}

		private void menuItemPolicyListAllowed_Click(object sender, System.EventArgs e)
		{
			Exception ee = null;
			try
			{
			}
			catch(Exception ex)
			{
				ee = ex;
				MessageBox.Show(ee.ToString(),"System exception");
				WriteLog("menuItemPolicyListAllowed_Click exception:" + ee.ToString());
			}
			GC.KeepAlive(this);
		}
		/// <summary>
		/// After an ordinary key, refilters the drop-down by the current text, opens it when
		/// something matches, and restores the caret, which refilling moves. After an arrow or
		/// shift key, only clears cursorPressed.
		/// </summary>
		private void comboBoxAddress_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			Exception ee = null;
			int keyWordEnd;
			String tmpStr = null;
			ee = null;
			try
			{
				if (!cursorPressed)
				{
					// The caret position is saved before FilterComboBox clears and refills the
					// items.
					keyWordEnd = (sender as ComboBox).SelectionStart;
					tmpStr = comboBoxAddress.Text;
					if(FilterComboBox(comboBoxAddress.Text) == 1)
					{
						comboBoxAddress.DroppedDown = true;
					}
					comboBoxAddress.SelectionStart=keyWordEnd;
				}
				else
				{
					cursorPressed = false;
				}
			}
			catch(Exception eee)
			{
				ee = eee;
				MessageBox.Show(ee.ToString(),"System exception");
				WriteLog("comboBoxAddress_KeyUp exception: " + ee.ToString());
			}
			
			GC.KeepAlive(this);
		}

		/// <summary>
		/// Up and down are marked handled while the list is closed, and arrow and shift keys set
		/// cursorPressed so that the next KeyUp and selection change neither refilter nor navigate.
		/// </summary>
		private void comboBoxAddress_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			if(e.KeyValue == 40 || e.KeyValue == 38)
			{
				//handle down and up arrow keys
				if(!comboBoxAddress.DroppedDown)
				{
					e.Handled = true;
				}
			}
			if(e.KeyValue == 40 || e.KeyValue == 38 ||	//down && up arrows
				e.KeyValue == 37 || e.KeyValue == 39 || //left && right arrows
				e.KeyValue == 160 || e.KeyValue == 16		//shift keys
			)
			{
				cursorPressed = true;
			}
		}

		private unsafe void comboBoxAddress_DropDown(object sender, System.EventArgs e)
		{
			// Refills the list before it opens; FilterComboBox still applies the current address
			// text when there is any.
			FilterComboBox("");
			//this form is not activated, therefor no position updates are
			//calculated and user apps dont know where to render the dropdown
			IntPtr ad = Process.GetCurrentProcess().MainWindowHandle;
			Module1.SendMessageW(ad.ToInt32(), 0x20, 0, 0);
			GC.KeepAlive(this);
		}

		/// <summary>
		/// Recursively adds each subdirectory as a submenu, under Favorites at the top level or
		/// under the parent item otherwise, then fills it with its own subfolders and bookmarks. An
		/// empty folder gives an empty submenu.
		/// </summary>
		private void UpdateDirectory(String directory, MenuItem menuItem)
		{
			int i;
			String[] directories = null;
			MenuItem retval = null;
			MenuItem tmpMenuItem3;
			MenuItem tmpMenuItem2 = null;
			tmpMenuItem3=null;
			directories = Directory.GetDirectories(directory,"*");
			if(directories.Length > 0)
			{
				for(i=0; i<directories.Length; ++i)
				{
					retval=null;
					if(menuItem == null)
					{
						tmpMenuItem2 = createFolderMenuItem(directories[i].ToString());
						retval = tmpMenuItem2;
						this.MainMenuItemFavorites.MenuItems.Add(tmpMenuItem2);
					}
					else
					{
						tmpMenuItem3 = createFolderMenuItem(directories[i].ToString());
						retval = tmpMenuItem3;
						menuItem.MenuItems.Add(tmpMenuItem3);								
					}
					UpdateDirectory(directories[i].ToString(),retval);
					UpdateFiles(directories[i].ToString(),retval);
				}
			}
			GC.KeepAlive(this);
		}
	 
		/// <summary>
		/// Adds one bookmark item per .url file in the directory, to the given parent or to
		/// Favorites when the parent is null.
		/// </summary>
		private void UpdateFiles(String directory, MenuItem menuItem)
		{
			int i;
			String[] files = null;
			MenuItem retval;
			MenuItem tmpMenuItem;
			MenuItem tmpMenuItem2 = null;
			tmpMenuItem=null;
			retval=null;
			files = Directory.GetFiles(directory,"*.url");
			if(files.Length > 0)
			{
				for(i=0; i<files.Length; ++i)
				{
					retval=null;
					if(menuItem != null)
					{
						tmpMenuItem = createBookMarkMenuItem(files[i].ToString());
						retval = tmpMenuItem;
						menuItem.MenuItems.Add(tmpMenuItem);								
					}
					else
					{
						tmpMenuItem2 = createBookMarkMenuItem(files[i].ToString());
						retval = tmpMenuItem2;
						this.MainMenuItemFavorites.MenuItems.Add(tmpMenuItem2);
					}
				}
			}
			GC.KeepAlive(this);
		}

		/// <summary>
		/// Uses the last path part as the caption: "C:\Fav\News" gives "News".
		/// </summary>
		private MenuItem createFolderMenuItem(String aName)
		{	
			MenuItem retval = null;
			retval = new MenuItem();
			retval.Text = aName.Substring(aName.LastIndexOf(Path.DirectorySeparatorChar)+1);
			GC.KeepAlive(this);
			return retval;
		}

		/// <summary>
		/// Caption is the file name without its extension, and the Tag holds the URL read by
		/// GetUrl. Example: "C:\Fav\Site.url" gives nameStart 7 and the last '.' at 11, so the
		/// length is 4 and the caption "Site".
		/// </summary>
		private MenuItem createBookMarkMenuItem(String aName)
		{	
			MenuItem retval = null;
			int nameStart;
			String cutName = null;
			retval = new MenuItem();
			nameStart = aName.LastIndexOf(Path.DirectorySeparatorChar) + 1;
			int nameLen = aName.LastIndexOf(".") - nameStart;
			cutName = aName.Substring(nameStart,nameLen);
			retval.Text = cutName;
			retval.Tag = GetUrl(aName);
			retval.Click += new EventHandler(favoritesCustomMenu_Click);
			GC.KeepAlive(this);
			return retval;
		}
		
		/// <summary>
		/// Removes each character in Path.InvalidPathChars from the name: "A|B" becomes "AB".
		/// </summary>
		private String RemoveIllegalFileNameChars(String aFileName)
		{
			Array illegalChars;
			illegalChars = null;
			illegalChars = Path.InvalidPathChars;
			System.Collections.IEnumerator myEnumerator = illegalChars.GetEnumerator();
			while(myEnumerator.MoveNext())
			{
				aFileName = aFileName.Replace(myEnumerator.Current.ToString(),"");
			}

			GC.KeepAlive(this);
			return aFileName;
		}
		
		/// <summary>
		/// Puts the bookmark's URL into the address box and navigates the active session's browser
		/// to it directly, after clearing its navigation-tracking fields. An empty URL does
		/// nothing.
		/// </summary>
		private void favoritesCustomMenu_Click(object sender, System.EventArgs e)
		{
			int i;
			String tmpUrl = null;
			tmpUrl=(String)(sender as MenuItem).Tag;
			if(tmpUrl.Length > 0)
			{
				comboBoxAddress.Text = tmpUrl;
				for(i=0;i<sessionList.Count;++i)
				{
					if(((CSessionInformation)sessionList[i]).GetSessionName().CompareTo(activeSessionName) == 0)
					{
						((CSessionInformation)sessionList[i]).SetBrowserEnabledState(true);
						((CSessionInformation)sessionList[i]).SetTopLevelDisp(null);
						((CSessionInformation)sessionList[i]).SetCurrentURL("");
						((CSessionInformation)sessionList[i]).SetFirstURLLocation("");
						((CSessionInformation)sessionList[i]).SetLocationURL("");
						((CSessionInformation)sessionList[i]).SetRefreshURL("");
						((CSessionInformation)sessionList[i]).SetCanAddFrame(true);
						((CSessionInformation)sessionList[i]).GetBrowser().Navigate(tmpUrl);
					}
				}
			}
			GC.KeepAlive(this);
		}

		private void Form1_MouseEnter(object sender, System.EventArgs e)
		{
			// Makes the cursor visible again when the mouse enters the form.
			Cursor tmpCursor = this.Cursor;
			tmpCursor=Cursor.Current;
			Cursor.Show();
			GC.KeepAlive(this);
		}

		private void comboBoxAddress_SelectionChangeCommitted(object sender, System.EventArgs e)
		{
			//============= SAME AS KEYPRESS EVENT ENTER ============
			AddUrlToAddressComboBox_EventHandler(comboBoxAddress.Text);
			// A pick from the list is stored in TypedURLs as well, and the reload lets later
			// filtering include it.
			AddUrlToTypedUrls(comboBoxAddress.Text);
			LoadTypedUrlsToDataTable();
			int i;
			for(i=0;i<sessionList.Count;i++)
			{
				if(((CSessionInformation)sessionList[i]).GetSessionName().CompareTo(activeSessionName) == 0)
				{
					((CSessionInformation)sessionList[i]).SetBrowserEnabledState(true);
					((CSessionInformation)sessionList[i]).SetTopLevelDisp(null);
					((CSessionInformation)sessionList[i]).SetCurrentURL("");
					((CSessionInformation)sessionList[i]).SetFirstURLLocation("");
					((CSessionInformation)sessionList[i]).SetLocationURL("");
					((CSessionInformation)sessionList[i]).SetRefreshURL("");
					((CSessionInformation)sessionList[i]).SetCanAddFrame(true);
					((CSessionInformation)sessionList[i]).Navigate(comboBoxAddress.Text);
					break;
				}
			}
			GC.KeepAlive(this);
		}

		private void Form1_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			// Works because KeyPreview is set true at the end of InitializeComponent, so the form
			// sees F5 before the focused control.
			if(e.KeyCode == Keys.F5)
			{
				e.Handled = true; // don't SEND refresh command to all sessions if this is pressed
			}
			GC.KeepAlive(this);
		}

		/// <summary>
		/// Receives data from the external messaging utility and hands it to the owning form's
		/// ExtReceiveMessage on the UI thread.
		/// </summary>
		public class ExtAppReceiver : IExternalAppUtilMessagingInteface
        {
            public Form1 owner;

            public delegate void ReceiveMessageHandler(byte[] bData, int length, int msgid, Object classroom, Object destination);

            public ExtAppReceiver(Form1 form) 
            { 
                owner = null;
                Debug.WriteLine("ExtAppReceiver::Constructor() setting owner");
                // owner must be set for messages to be forwarded; with null, ReceiveMessage only
                // writes a debug line.
                owner = form; 
            }

            public virtual void ReceiveMessage(byte[] bData, int length, int msgid, Object classroom, Object destination)
            {
                object[] args = null;

                if (owner != null)
                {
                    args = new object[5];
					args[0] = bData;
					args[1] = length;
					args[2] = msgid;
					args[3] = classroom;
					args[4] = destination;
					
                    // Invoke blocks this thread until ExtReceiveMessage has finished on the UI
                    // thread, so messages are handled one at a time and in arrival order.
                    owner.Invoke(new ReceiveMessageHandler(owner.ExtReceiveMessage), args);
                }
                else
                    Debug.WriteLine("ExtAppReceiver::ReceiveMessage() owner == nullptr");

                GC.KeepAlive(this);
            }

        }

		[HandleProcessCorruptedStateExceptions]
		protected override void Dispose(Boolean disposing)
		{
			// Managed disposal runs ReleaseResources, which also calls Application.Exit;
			// base.Dispose runs in finally even if that release throws. The finalizer path skips
			// managed cleanup.
			if (disposing)
			{
				try
				{
					ReleaseResources();
				}
				finally
				{
					base.Dispose(true);
				}
			}
			else
			{
				base.Dispose(false);
			}
		}

		/// <summary>
		/// Reports every key as an input key, so keys such as arrows and Tab reach the key events
		/// instead of moving focus between controls.
		/// </summary>
		protected override Boolean IsInputKey(Keys keyData)
		{
			return true;
		}
	}
}
