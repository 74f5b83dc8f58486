/*
 * Keeps the state of one browser session and wraps a WebBrowserInterfaceForm shown in a TabPage.
 * Browser events come in through the handlers here. They record each navigated frame in a
 * CFrameList, update the current and refresh URLs, and tell the host UI about changes through
 * events and delegates. The shared toolbar buttons are updated only when
 * RequestActiveSession_Event names this session. When the follow policy is on, the finished frame
 * layout is turned into a command list and sent through SendCommandListToSession_Event. That
 * happens when loading completes or the browse timeout timer fires, and only if the layout differs
 * from the last one sent. Per-session settings are saved under the current user's registry, keyed
 * by the session name.
 */
namespace NSessionInformation
{
	using System;
	using System.Collections;
	using System.Runtime.InteropServices;
	using System.Windows.Forms;
	using mshtml;

	using MsHtmHstInterop;
	using WebBrowserInterface;

	using NFrameList;
	using NCommandList;
    using TeacherBrowser;

	using Microsoft.Win32;

	public partial class CSessionInformation : System.IDisposable, MsHtmHstInterop.IDocHostUIHandler
	{
		/// <summary>
		/// Prefixes this session's registry value names, and is compared with
		/// RequestActiveSession_Event to decide whether this session drives the shared toolbar
		/// buttons.
		/// </summary>
		private string	name;
		/// <summary>
		/// Handed unchanged, together with session, to SendCommandListToSession_Event when a frame
		/// list is sent.
		/// </summary>
		private Object	classroom;
		private Object	session;
		private bool	showToolBar;
		private bool	denyPopUpWindow;
	    private bool suppressErrors;
		private bool	followPolicy;
		/// <summary>
		/// Only stored and returned here; the top-level checks in the navigation handlers compare
		/// against browser.ActiveXInstance instead.
		/// </summary>
		private Object	topLevelDisp;
		private ArrayList	siteDisps;
		private string	currentURL;
		private string	firstURLLocation;
		private string  locationURL;
		private string	browserTitle;
		private string	refreshURL;
	    private bool goBackButtonEnabled;
		private bool	goForwardButtonEnabled;
		private bool	stopButtonEnabled;
		private bool	refreshButtonEnabled;
		private bool	followButtonEnabled;
		private bool	settingsButtonEnabled;
		private bool	addressBagInitialized;
		private bool	canAddFrame;
		/// <summary>
		/// Frames of the page being loaded, filled by BeforeNavigate2 and marked complete by
		/// DocumentComplete.
		/// </summary>
		private CFrameList	frameList;
		/// <summary>
		/// Snapshot of the frame list as last sent. It stays null until the first send, which makes
		/// HasFramelistChanged report a change the first time.
		/// </summary>
		private CFrameList prevFrameList;
		private WebBrowserInterfaceForm browser;
		private System.Windows.Forms.TabPage	tabPage;
	    private bool goHome;
		private bool	browserEnabled;
		private bool	disposed;

		/// <summary>
		/// Created only when the BrowseTimeout registry value exists, so the BeforeNavigate2 and
		/// DocumentComplete handlers check it for null before use.
		/// </summary>
		private System.Timers.Timer timer;
		/// <summary>
		/// Timeout in milliseconds; defaults to 60000 when the registry holds no value.
		/// </summary>
		private int browseTimeout;
		private bool bStrictMode;
		private string strStrictList;
		private string strOpenList;
		private string strTempList;
		private string elementURL;
		private string strOpenFile;
		private string strStrictFile;
		private string strTempAllowed;




		public FormPopUpDialog formPopUpDialog;

		public delegate void delegateWriteLog_Event(string aLogLine);

		public event delegateWriteLog_Event WriteLog_Event;

		protected void raise_WriteLog_Event(string value0)
		{
			// Copying the handler into a local first means a handler removed between the null
			// check and the call cannot cause a null invocation; every raise_ method below uses
			// the same pattern.
			delegateWriteLog_Event w_clone = WriteLog_Event;

			if ( w_clone != null)
			{
				w_clone(value0);
			}
		}



		public delegate void delegateUpdateStatusBarText_Event(string aText);

		public event delegateUpdateStatusBarText_Event UpdateStatusBarText_Event;

		protected void raise_UpdateStatusBarText_Event(string value0)
		{
			delegateUpdateStatusBarText_Event w_clone = UpdateStatusBarText_Event;

			if ( w_clone != null)
			{
				w_clone(value0);
			}
		}



		public delegate void delegateUpdateBrowserTitle_Event(string aText);

		public event delegateUpdateBrowserTitle_Event UpdateBrowserTitle_Event;

		protected void raise_UpdateBrowserTitle_Event(string value0)
		{
			delegateUpdateBrowserTitle_Event w_clone = UpdateBrowserTitle_Event;

			if ( w_clone != null)
			{
				w_clone(value0);
			}
		}



		public delegate void delegateUpdateForwardButtonState_Event([MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool aValue);

		public event delegateUpdateForwardButtonState_Event UpdateForwardButtonState_Event;

		protected void raise_UpdateForwardButtonState_Event([MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool value0)
		{
			delegateUpdateForwardButtonState_Event w_clone = UpdateForwardButtonState_Event;

			if ( w_clone != null)
			{
				w_clone(value0);
			}
		}



		public delegate void delegateUpdateBackButtonState_Event([MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool aValue);

		public event delegateUpdateBackButtonState_Event UpdateBackButtonState_Event;

		protected void raise_UpdateBackButtonState_Event([MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool value0)
		{
			delegateUpdateBackButtonState_Event w_clone = UpdateBackButtonState_Event;

			if ( w_clone != null)
			{
				w_clone(value0);
			}
		}




		public delegate void delegateUpdateStopButtonState_Event([MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool aValue);

		public event delegateUpdateStopButtonState_Event UpdateStopButtonState_Event;

		protected void raise_UpdateStopButtonState_Event([MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool value0)
		{
			delegateUpdateStopButtonState_Event w_clone = UpdateStopButtonState_Event;

			if ( w_clone != null)
			{
				w_clone(value0);
			}
		}




		public delegate void delegateUpdateRefreshButtonState_Event([MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool aValue);

		public event delegateUpdateRefreshButtonState_Event UpdateRefreshButtonState_Event;

		protected void raise_UpdateRefreshButtonState_Event([MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool value0)
		{
			delegateUpdateRefreshButtonState_Event w_clone = UpdateRefreshButtonState_Event;

			if ( w_clone != null)
			{
				w_clone(value0);
			}
		}




		public delegate void delegateUpdateHomeButtonState_Event([MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool aValue);

		public event delegateUpdateHomeButtonState_Event UpdateHomeButtonState_Event;

		protected void raise_UpdateHomeButtonState_Event([MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool value0)
		{
			delegateUpdateHomeButtonState_Event w_clone = UpdateHomeButtonState_Event;

			if ( w_clone != null)
			{
				w_clone(value0);
			}
		}




		public delegate void delegateUpdateSearchButtonState_Event([MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool aValue);

		public event delegateUpdateSearchButtonState_Event UpdateSearchButtonState_Event;

		protected void raise_UpdateSearchButtonState_Event([MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool value0)
		{
			delegateUpdateSearchButtonState_Event w_clone = UpdateSearchButtonState_Event;

			if ( w_clone != null)
			{
				w_clone(value0);
			}
		}




		public delegate void delegateUpdatePrintButtonState_Event([MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool aValue);

		public event delegateUpdatePrintButtonState_Event UpdatePrintButtonState_Event;

		protected void raise_UpdatePrintButtonState_Event([MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool value0)
		{
			delegateUpdatePrintButtonState_Event w_clone = UpdatePrintButtonState_Event;

			if ( w_clone != null)
			{
				w_clone(value0);
			}
		}




		public delegate void delegateUpdateSendButtonState_Event([MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool aValue);

		public event delegateUpdateSendButtonState_Event UpdateSendButtonState_Event;

		protected void raise_UpdateSendButtonState_Event([MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool value0)
		{
			delegateUpdateSendButtonState_Event w_clone = UpdateSendButtonState_Event;

			if ( w_clone != null)
			{
				w_clone(value0);
			}
		}




		public delegate void delegateUpdateFollowButtonState_Event([MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool aValue);

		public event delegateUpdateFollowButtonState_Event UpdateFollowButtonState_Event;

		protected void raise_UpdateFollowButtonState_Event([MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool value0)
		{
			delegateUpdateFollowButtonState_Event w_clone = UpdateFollowButtonState_Event;

			if ( w_clone != null)
			{
				w_clone(value0);
			}
		}




		public delegate void delegateUpdateSettingsButtonState_Event([MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool aValue);

		public event delegateUpdateSettingsButtonState_Event UpdateSettingsButtonState_Event;

		protected void raise_UpdateSettingsButtonState_Event([MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool value0)
		{
			delegateUpdateSettingsButtonState_Event w_clone = UpdateSettingsButtonState_Event;

			if ( w_clone != null)
			{
				w_clone(value0);
			}
		}




		public delegate void delegateAddURLToAddressComboBox_Event(string aURL);

		public event delegateAddURLToAddressComboBox_Event AddURLToAddressComboBox_Event;

		protected void raise_AddURLToAddressComboBox_Event(string value0)
		{
			delegateAddURLToAddressComboBox_Event w_clone = AddURLToAddressComboBox_Event;

			if ( w_clone != null)
			{
				w_clone(value0);
			}
		}




	    public delegate string delegateRequestActiveSession_Event();

		/// <summary>
		/// A public delegate field rather than an event, so outside code can replace or call it
		/// directly; this class invokes it directly as well.
		/// </summary>
		public delegateRequestActiveSession_Event RequestActiveSession_Event;




		public delegate string delegateRequestAddressComboBoxText_Event();

		public event delegateRequestAddressComboBoxText_Event RequestAddressComboBoxText_Event;

		/// <summary>
		/// Yields null when nobody has subscribed.
		/// </summary>
		protected string raise_RequestAddressComboBoxText_Event()
		{
			delegateRequestAddressComboBoxText_Event w_clone = RequestAddressComboBoxText_Event;

			if ( w_clone != null)
			{
				return w_clone();
			}
			else
			{
				return null;
			}
		}




		public delegate void delegateSetAddressComboBoxText_Event(string aURL);

		public event delegateSetAddressComboBoxText_Event SetAddressComboBoxText_Event;

		protected void raise_SetAddressComboBoxText_Event(string value0)
		{
			delegateSetAddressComboBoxText_Event w_clone = SetAddressComboBoxText_Event;

			if ( w_clone != null)
			{
				w_clone(value0);
			}
		}




		public delegate string delegateRequestLocalizedText_Event(string aTextTag);

		public event delegateRequestLocalizedText_Event RequestLocalizedText_Event;

		/// <summary>
		/// Yields null when no subscriber exists, so each caption in NewWindow3 would then be set
		/// to null.
		/// </summary>
		protected string raise_RequestLocalizedText_Event(string value0)
		{
			delegateRequestLocalizedText_Event w_clone = RequestLocalizedText_Event;

			if ( w_clone != null)
			{
				return w_clone(value0);
			}
			else
			{
				return null;
			}
		}




		public delegate int delegateRequestSessionCount_Event();

		public delegateRequestSessionCount_Event RequestSessionCount_Event;




		public delegate void delegateUnFocusAddressComboBox_Event();

		public event delegateUnFocusAddressComboBox_Event UnFocusAddressComboBox_Event;

		protected void raise_UnFocusAddressComboBox_Event()
		{
			delegateUnFocusAddressComboBox_Event w_clone = UnFocusAddressComboBox_Event;

			if ( w_clone != null)
			{
				w_clone();
			}
		}

		public delegate void delegateSetComboBoxAddressState_Event([MarshalAs(UnmanagedType.U1)] bool aState);

		public delegateSetComboBoxAddressState_Event SetComboBoxAddressState_Event;




		public delegate void delegateSendElementToSession_Event(string sessionName, string url);

		public event delegateSendElementToSession_Event SendElementToSession_Event;

		protected void raise_SendElementToSession_Event(string value0, string value1)
		{
			delegateSendElementToSession_Event w_clone = SendElementToSession_Event;

			if ( w_clone != null)
			{
				w_clone(value0, value1);
			}
		}




		public delegate void delegateSendElementToAll_Event(string url);

		public event delegateSendElementToAll_Event SendElementToAll_Event;

		protected void raise_SendElementToAll_Event(string value0)
		{
			delegateSendElementToAll_Event w_clone = SendElementToAll_Event;

			if ( w_clone != null)
			{
				w_clone(value0);
			}
		}




		public delegate int delegateSendCommandListToSession_Event(CCommandList aCommandList, Object aClassroom, Object aSession);

		public event delegateSendCommandListToSession_Event SendCommandListToSession_Event;

		/// <summary>
		/// Yields 0 when no handler is attached.
		/// </summary>
		protected int raise_SendCommandListToSession_Event(CCommandList value0, Object value1, Object value2)
		{
			delegateSendCommandListToSession_Event w_clone = SendCommandListToSession_Event;

			if ( w_clone != null)
			{
				return w_clone(value0, value1, value2);
			}
			else
			{
				return 0;
			}
		}




		[return: MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
		private delegate bool delegateImage_oncontextmenu(IHTMLEventObj e);




		/// <summary>
		/// After construction, browser, tabPage and frameList are null. SetTabPage,
		/// SetBrowserEnabledState, Navigate and the navigation handlers dereference them, so those
		/// fields have to be set before they run.
		/// </summary>
		public CSessionInformation()
		{
			InitialiseMemberVariables();
		}




		public void SetSessionName(string aName)
		{
			name = aName;
		}

		public string GetSessionName()
		{
			return name;
		}




		public object GetClassroomObject()
		{
			return classroom;
		}




		public object GetSessionObject()
		{
			return session;
		}




		/// <summary>
		/// Marshals onto the tab page's UI thread by invoking this same method through
		/// tabPage.Invoke. The second pass then finds InvokeRequired false and sets the text
		/// directly.
		/// </summary>
		public void SetSessionText(string aText)
		{
			delegateSetSessionText w_SetSessionText = null;
			object[] w_passArguments = null;

			if (tabPage.InvokeRequired)
			{
				w_SetSessionText = new delegateSetSessionText(this.SetSessionText);

				w_passArguments = new object[1];
				w_passArguments[0] = aText;

				tabPage.Invoke(w_SetSessionText, w_passArguments);
			}
			else
			{
				tabPage.Text = aText;
			}
		}




		public string GetSessionText()
		{
			string w_Text;

			w_Text = tabPage.Text;

			return w_Text;
		}




		/// <summary>
		/// The field is updated before the name check, so with an empty session name the change
		/// stays in memory only. Otherwise the flag is saved as integer 0 or 1 under
		/// "&lt;name&gt;_showToolbar"; for example, session "Lab1" with true stores
		/// Lab1_showToolbar = 1.
		/// </summary>
		public void SetShowToolBar([MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool aValue)
		{
			const bool TRUE = true;

			RegistryKey w_registryKey = null;
			string w_showToolbar;

			w_showToolbar = null;

			showToolBar = aValue;

			if (name == "") return;

			w_registryKey = Registry.CurrentUser.OpenSubKey(CMCCommon.CMCCommonDefs.GetSharedComponentsRegistryRoot() + @"\Browser Control\SessionSettings",true);
			w_showToolbar = "0";
			if (aValue == TRUE)
			{
				w_showToolbar = "1";
			}
			// Parses "0" or "1" into the integer that is written, so the registry holds a number
			// rather than the string.
			int w_value = Int16.Parse(w_showToolbar);
			w_registryKey.SetValue(name + "_showToolbar", w_value);
			w_registryKey.Close();
		}




		/// <summary>
		/// Changes only the in-memory flag and writes nothing to the registry.
		/// </summary>
		public void SetShowToolBar_NoSave([MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool aValue)
		{
			showToolBar = aValue;
		}




	    [return: MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
	    public bool GetShowToolBar()
		{
			return showToolBar;
		}




		/// <summary>
		/// Same save scheme as SetShowToolBar, written under "&lt;name&gt;_BlockPopUp".
		/// </summary>
		public void SetDenyPopUpWindow([MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool aValue)
		{
			const bool TRUE = true;

			RegistryKey w_registryKey = null;
			string w_showToolbar;

			w_showToolbar = null;

			denyPopUpWindow = aValue;

			if (name == "") return;

			w_registryKey = Registry.CurrentUser.OpenSubKey(CMCCommon.CMCCommonDefs.GetSharedComponentsRegistryRoot() + @"\Browser Control\SessionSettings",true);
			w_showToolbar = "0";
			if (aValue == TRUE)
			{
				w_showToolbar = "1";
			}
			int w_value = Int16.Parse(w_showToolbar);
			w_registryKey.SetValue(name + "_BlockPopUp", w_value);
			w_registryKey.Close();
		}




		/// <summary>
		/// In-memory only, with no registry write.
		/// </summary>
		public void SetDenyPopUpWindow_NoSave([MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool aValue)
		{
			denyPopUpWindow = aValue;
		}




		[return: MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
		public bool GetDenyPopUpWindow()
		{
			return denyPopUpWindow;
		}



		[return: MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
		public bool GetSuppressJavaScriptErrors()
		{
			return suppressErrors;
		}





		/// <summary>
		/// Goes through the _NoSave variant, so the browser's ScriptErrorsSuppressed changes at
		/// once as well as the field. It then saves 0 or 1 under "&lt;name&gt;_SuppressErrors"
		/// unless the name is empty.
		/// </summary>
		public void SetSuppressJavaScriptErrors([MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool aValue)
		{
			const bool TRUE = true;

			RegistryKey w_registryKey = null;
			string w_showToolbar;

			w_showToolbar = null;

			SetSuppressJavaScriptErrors_NoSave(aValue);

			if (name == "") return;

			w_registryKey = Registry.CurrentUser.OpenSubKey(CMCCommon.CMCCommonDefs.GetSharedComponentsRegistryRoot() + @"\Browser Control\SessionSettings",true);
			w_showToolbar = "0";
			if (aValue == TRUE)
			{
				w_showToolbar = "1";
			}
			int w_value = Int16.Parse(w_showToolbar);
			w_registryKey.SetValue(name + "_SuppressErrors", w_value);
			w_registryKey.Close();
		}



		public void SetSuppressJavaScriptErrors_NoSave([MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool aValue)
		{
			suppressErrors = aValue;
			// The null guard lets this run before a browser is attached; in that case only the
			// field records the value.
			if (browser != null)
			{
				browser.ScriptErrorsSuppressed = aValue;
			}
		}



		public void SetFollowPolicy([MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool aValue)
		{
			followPolicy = aValue;
		}




		[return: MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
		public bool GetFollowPolicy()
		{
			return followPolicy;
		}




		public void SetTopLevelDisp(object aObject)
		{
			topLevelDisp = aObject;
		}




		public object GetTopLevelDisp()
		{
			return topLevelDisp;
		}




		public void SetCurrentURL(string aURL)
		{
			raise_WriteLog_Event("CSessionInformation::SetCurrentURL " + aURL);
			currentURL = aURL;
		}




		public string GetCurrentURL()
		{
			return currentURL;
		}




		public void SetFirstURLLocation(string aURL)
		{
			if (aURL.Length == 0)
			{
				raise_WriteLog_Event("CSessionInformation::SetFirstURLLocation: EmptyStr");
			}
			else
			{
				raise_WriteLog_Event("CSessionInformation::SetFirstURLLocation2: " + aURL);
			}

			firstURLLocation = aURL;
		}




		public string GetFirstURLLocation()
		{
			return firstURLLocation;
		}




		public void SetLocationURL(string aURL)
		{
			raise_WriteLog_Event("CSessionInformation::SetLocationURL " + aURL);
			locationURL = aURL;
		}




		public string GetLocationURL()
		{
			return locationURL;
		}




		public void SetBrowserTitle(string aURL)
		{
			browserTitle = aURL;
		}




		public string GetBrowserTitle()
		{
			return browserTitle;
		}




		public void SetRefreshURL(string aURL)
		{
			refreshURL = aURL;
		}




		public string GetRefreshURL()
		{
			return refreshURL;
		}




		public void SetGoBackButtonState([MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool aValue)
		{
			goBackButtonEnabled = aValue;
		}




		[return: MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
		public bool GetGoBackButtonState()
		{
			return goBackButtonEnabled;
		}




		public void SetGoForwardButtonState([MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool aValue)
		{
			goForwardButtonEnabled = aValue;
		}




		[return: MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
		public bool GetGoForwardButtonState()
		{
			return goForwardButtonEnabled;
		}




		public void SetStopButtonState([MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool aValue)
		{
			stopButtonEnabled = aValue;
		}




		[return: MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
		public bool GetStopButtonState()
		{
			return stopButtonEnabled;
		}




		public void SetFollowButtonState([MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool aValue)
		{
			followButtonEnabled = aValue;
		}




		[return: MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
		public bool GetFollowButtonState()
		{
			return followButtonEnabled;
		}




		public void SetSettingsButtonState([MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool aValue)
		{
			settingsButtonEnabled = aValue;
		}




		[return: MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
		public bool GetSettingsButtonState()
		{
			return settingsButtonEnabled;
		}




		public void SetRefreshButtonState([MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool aValue)
		{
			refreshButtonEnabled = aValue;
		}




		[return: MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
		public bool GetRefreshButtonState()
		{
			return refreshButtonEnabled;
		}




		public void SetCanAddFrame([MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool aValue)
		{
			canAddFrame = aValue;
		}




		[return: MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
		public bool GetCanAddFrame()
		{
			return canAddFrame;
		}




		/// <summary>
		/// Needs browser already assigned. It loads about:blank so that browser.Document exists
		/// before the cast to ICustomDoc.
		/// </summary>
		public void SetTabPage(System.Windows.Forms.TabPage aTabPage)
		{
			MsHtmHstInterop.ICustomDoc w_ICustomDoc = null;

			string w_blank = null;

			w_ICustomDoc = null;

			tabPage = aTabPage;
			w_blank = "about:blank";
			browser.Navigate(w_blank);

			w_ICustomDoc = (MsHtmHstInterop.ICustomDoc)(object) browser.Document;
			// Routes MSHTML's host UI callbacks, such as context menu requests, to the
			// IDocHostUIHandler methods at the end of this class.
			w_ICustomDoc.SetUIHandler(this);
		}




		public System.Windows.Forms.TabPage GetTabPage()
		{
			return tabPage;
		}




		public void SetGoHomeState([MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool aState)
		{
			goHome = aState;
		}




		[return: MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
		public bool GetGoHomeState()
		{
			return goHome;
		}




		/// <summary>
		/// Besides storing the flag, this sets AllowNavigation on the browser, so false blocks
		/// further navigation in this session.
		/// </summary>
		public void SetBrowserEnabledState([MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool aState)
		{
			browserEnabled = aState;
			browser.AllowNavigation = aState;
		}




		[return: MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
		public bool GetBrowserEnabledState()
		{
			return browserEnabled;
		}




		public WebBrowserInterfaceForm GetBrowser()
		{
			return browser;
		}




		/// <summary>
		/// Returns 0 when browser.GoHome succeeds. On an exception it shows the exception text in a
		/// message box and returns -1.
		/// </summary>
		public int GoHome()
		{
			int w_ErrorCode;
			Exception w_Exception = null;

			w_ErrorCode = -1;

			try
			{
				browser.GoHome();

				w_ErrorCode = 0;
				return w_ErrorCode;
			}
			catch (Exception w_Exception2)
			{
				w_Exception = w_Exception2;
				MessageBox.Show(w_Exception.ToString(), "System exception");
				return w_ErrorCode;
			}
		}




		/// <summary>
		/// Turns a typed address into an absolute URI before navigating. If parsing throws, the raw
		/// string is passed to the browser as typed.
		/// </summary>
		public void Navigate(string aURL)
		{
			Uri w_uri = null;
			Exception w_Exception = null;

			raise_WriteLog_Event("CSessionInformation::Navigate " + aURL + " session name: " + this.name);

			w_uri = null;

			try
			{
				if (aURL.Contains("://") || (aURL.IndexOf(@":\") == 1))
				{
					w_uri = new Uri(aURL);
				}
				else
				{
					w_uri = new Uri("http://" + aURL);
				}
			}
			catch(Exception w_Exception2)
			{
				w_Exception = w_Exception2;
				raise_WriteLog_Event("CSessionInformation::Navigate Uri Exception " + w_Exception.ToString());
				browser.Navigate(aURL);
				return;
			}

			browser.Navigate(w_uri.ToString());
		}




		public CFrameList GetFrameList()
		{
			return frameList;
		}




		/// <summary>
		/// Runs for each navigation, top level or frame. It starts the browse timeout and records
		/// the target frame in frameList. When this is the active session, it switches the toolbar
		/// to the loading state (Stop on, Refresh off).
		/// </summary>
		public void BeforeNavigate2_EventHandler(object sender, WebBrowserBeforeNavigate2EventArgs e)
		{
			const bool TRUE = true;

			string w_url = null;
			string w_targetFrameName = null;
			string w_postData = null;
			string w_headers = null;
			string w_activeSession = null;
			short w_frameCount;

			w_url = e.Url.ToString();
			w_targetFrameName = "";
			if (e.TargetFrameName != null)
			{
				w_targetFrameName = e.TargetFrameName.ToString();
			}

			w_frameCount = frameList.Count();
			raise_WriteLog_Event("BeforeNavigate2_EventHandler framelist count: " + w_frameCount.ToString());
			raise_UnFocusAddressComboBox_Event();

			raise_WriteLog_Event("CSessionInformation::BeforeNavigate2_EventHandler " + "URL: " + w_url + " session name: " + name);

			// javascript: URLs return here before the timer is started or the frame list is
			// touched, so script links never count as a new page load.
			if (w_url.StartsWith("javascript:"))
			{
				raise_WriteLog_Event("CSessionInformation::BeforeNavigate2_EventHandler javascript in URL detected, no processing just let continue");
				return;
			}

			// AutoReset false makes the timer fire at most once per start. DocumentComplete stops
			// it when every frame has finished; otherwise OnSiteTimeOut runs after browseTimeout.
			if (timer != null && GetFollowPolicy() == TRUE)
			{
				timer.AutoReset = false;
				timer.Start();
			}

			// Only the main document's navigation updates the refresh URL, current URL and address
			// box text; frame navigations leave them as they are.
			if (IsTopLevelDocument(browser.ActiveXInstance, sender))
			{
				raise_WriteLog_Event("BeforeNavigate2() TopLevel Disp found: " + w_url);
				SetRefreshURL(w_url);
				SetCurrentURL(w_url);
				raise_SetAddressComboBoxText_Event(w_url);
			}

			w_postData = "";
			w_headers = "";

			// A named target frame is appended to the existing list. A top-level navigation with
			// no target clears the list and starts it over with the single entry "_MyMainFrame_".
			// A frame navigation that is neither adds nothing.
			if (!w_targetFrameName.Equals(""))
			{
				frameList.AddFrame(w_targetFrameName, w_url, w_postData, w_headers, sender, false);
			}
			else if (IsTopLevelDocument(browser.ActiveXInstance, sender))
			{
				frameList.ClearList();
				frameList.AddFrame("_MyMainFrame_", w_url, w_postData, w_headers, sender, false);
			}

			// Toolbar state is only pushed when this tab is the active session, so loading in a
			// background tab leaves the visible buttons alone.
			w_activeSession = RequestActiveSession_Event();
			if (w_activeSession.CompareTo(GetSessionName()) == 0)
			{
				SetStopButtonState(true);
				SetRefreshButtonState(false);
				raise_UpdateStopButtonState_Event(GetStopButtonState());
				raise_UpdateRefreshButtonState_Event(GetRefreshButtonState());
			}
		}




		/// <summary>
		/// Updates the forward button only for the active session. The null check lets it run
		/// before the host has assigned RequestActiveSession_Event.
		/// </summary>
		public void CanGoForwardChanged(object sender, EventArgs e)
		{
			if (RequestActiveSession_Event != null && GetSessionName().CompareTo(RequestActiveSession_Event()) == 0)
			{
				SetGoForwardButtonState(browser.CanGoForward);
				raise_UpdateForwardButtonState_Event(browser.CanGoForward);
			}
		}




		public void CanGoBackChanged(object sender, EventArgs e)
		{
			if (RequestActiveSession_Event != null && GetSessionName().CompareTo(RequestActiveSession_Event()) == 0)
			{
				SetGoBackButtonState(browser.CanGoBack);
				raise_UpdateBackButtonState_Event(browser.CanGoBack);
			}
		}




		/// <summary>
		/// Marks the frame whose document finished and stores its final URL. Once the browser
		/// reports Complete and every recorded frame is done, it stops the timeout. With the follow
		/// policy on, it also sends the frame list if that list differs from the last one sent.
		/// </summary>
		public void DocumentComplete_EventHandler(object sender, WebBrowserDocumentCompleteEventArgs e)
		{
			const bool TRUE = true;

			ArrayList w_frames = null;
			CFrame w_frame = null;
			string w_frameUrl = null;
			string w_frameName = null;
			object w_framepDisp = null;
			Exception w_Exception = null;
			int w_index;

			raise_WriteLog_Event("CSessionInformation::DocumentComplete_EventHandler " + " session name: " + name);
			raise_WriteLog_Event("NSessionInformation::CSessionInformation::DocumentComplete_EventHandler URL: " + e.Url.ToString());

			w_frames = frameList.GetFrameList();

			raise_WriteLog_Event("DocumentComplete_EventHandler Updating final URL for the frame...");

			for (w_index = 0; w_index < w_frames.Count; w_index++)
			{
				w_frame = w_frames[w_index] as CFrame;
				w_frameUrl = w_frame.GetFrameUrl();
				w_frameName = w_frame.GetFrameName();
				w_framepDisp = w_frame.GetFramepDisp();

				try
				{
					// The sender is matched to the frame whose stored dispatch object it equals;
					// frames with a different sender are left unchanged.
					if (sender.Equals(w_framepDisp))
					{
						w_frame.SetFrameCompleted();

						// When the reported URL differs from the recorded one, the frame's URL is
						// overwritten so that a later send carries the final address.
						if (!w_frameUrl.Equals(e.Url))
						{
							raise_WriteLog_Event("DocumentComplete_EventHandler URL Updated for frame " + w_frameName);
							raise_WriteLog_Event("DocumentComplete_EventHandler OLD URL " + w_frameUrl);
							raise_WriteLog_Event("DocumentComplete_EventHandler NEW URL " + e.Url.ToString());

							w_frame.SetFrameUrl(e.Url.ToString());

							// For the main document, the refresh URL, current URL and address box
							// also follow the final URL.
							if (sender.Equals(browser.ActiveXInstance))
							{
								SetRefreshURL(e.Url.ToString());
								SetCurrentURL(e.Url.ToString());
								raise_SetAddressComboBoxText_Event(e.Url.ToString());
							}
						}
					}
				}
				catch (Exception w_Exception2)
				{
					// An exception for one frame is logged and the loop moves on to the next
					// frame.
					w_Exception = w_Exception2;
					raise_WriteLog_Event("DocumentComplete_EventHandler " + w_Exception.ToString());
				}
			}

			// Logging only: writes each frame's completion status.
			for (w_index = 0; w_index < w_frames.Count; w_index++)
			{
				w_frame = w_frames[w_index] as CFrame;
				if (w_frame.GetCompletedStatus())
				{
					raise_WriteLog_Event("DocumentComplete_EventHandler Frame " + w_frame.GetFrameName() + " COMPLETED");
				}
				else
				{
					raise_WriteLog_Event("DocumentComplete_EventHandler Frame " + w_frame.GetFrameName() + " NOT COMPLETED");
				}
			}

			// Both checks are needed: the browser can report Complete while a recorded frame has
			// not finished, and the reverse. Until both hold, nothing is sent and the timeout
			// keeps running.
			if (browser.ReadyState == WebBrowserReadyState.Complete && frameList.HasAllFramesCompleted())
			{
				if (timer != null)
				{
					timer.Stop();
				}

				raise_WriteLog_Event("NSessionInformation::CSessionInformation::DocumentComplete_EventHandler ReadyState TRUE");

				if (RequestActiveSession_Event().CompareTo(GetSessionName()) == 0)
				{
					SetStopButtonState(false);
					SetRefreshButtonState(true);
					raise_UpdateStopButtonState_Event(GetStopButtonState());
					raise_UpdateRefreshButtonState_Event(GetRefreshButtonState());
				}

				if (GetFollowPolicy() == TRUE)
				{
					// Skips sending when the layout matches the snapshot from the last send, so
					// repeated completions of the same page send nothing.
					if (HasFramelistChanged())
					{
						SendFrameList();
					}
					else
					{
						raise_WriteLog_Event("NSessionInformation::CSessionInformation::DocumentComplete_EventHandler Framelist identical to last send framelist. Cancel sending...");
					}
				}
			}
			else
			{
				raise_WriteLog_Event("NSessionInformation::CSessionInformation::DocumentComplete_EventHandler GetTopLevelDisp compare false");
			}

			// Runs on every DocumentComplete call, whether or not the page has finished loading.
			HookDOMContextMenuEvent(sender);
		}




		/// <summary>
		/// Keeps the refresh and current URLs in step for the main document only; the address box
		/// is not touched here.
		/// </summary>
		public void NavigateComplete2_EventHandler(object sender, WebBrowserNavigateComplete2EventArgs e)
		{
			if (IsTopLevelDocument(browser.ActiveXInstance, sender))
			{
				raise_WriteLog_Event("NavigationComplete2() TopLevel Disp found: " + e.Url.ToString());
				SetRefreshURL(e.Url.ToString());
				SetCurrentURL(e.Url.ToString());
			}
		}




		/// <summary>
		/// Every popup request opens a modal dialog. OK cancels the popup and loads its URL in this
		/// session's own browser instead.
		/// </summary>
		public void NewWindow3_EventHandler(object sender, WebBrowserNewWindow3EventArgs e)
		{
			DialogResult w_dialogResult;

			raise_WriteLog_Event("CSessionInformation::NewWindow3_EventHandler " + " session name: " + name);

			w_dialogResult = DialogResult.None;

			formPopUpDialog = new FormPopUpDialog();
			formPopUpDialog.Text = raise_RequestLocalizedText_Event("TextPopUpDialogFormCaption");
			formPopUpDialog.radioButtonOpenExisting.Text = raise_RequestLocalizedText_Event("TextOpenToTeacherBrowser");
			formPopUpDialog.radioButtonCancel.Text = raise_RequestLocalizedText_Event("TextCancel");
			formPopUpDialog.radioButtonOpenNewWindow.Text = raise_RequestLocalizedText_Event("TextOpenToNewWindow");
			formPopUpDialog.buttonContinue.Text = raise_RequestLocalizedText_Event("TextContinue");

			w_dialogResult = formPopUpDialog.ShowDialog();

			if (w_dialogResult == DialogResult.OK)
			{
				e.Cancel = true;
				raise_SetAddressComboBoxText_Event(e.BstrUrl.ToString());
				browser.Navigate(e.BstrUrl.ToString());
			}
			else if (w_dialogResult == DialogResult.Cancel)
			{
				// Cancel drops the popup without navigating. Any other dialog result leaves
				// e.Cancel as it was, so the new window is allowed to open.
				e.Cancel = true;
			}
		}




		/// <summary>
		/// Status text reaches the status bar only when this session is the active one.
		/// </summary>
		public void StatusTextChange_EventHandler(object sender, EventArgs e)
		{
			if (GetSessionName().CompareTo(RequestActiveSession_Event()) == 0)
			{
				raise_UpdateStatusBarText_Event(browser.StatusText);
			}
		}




		/// <summary>
		/// Unlike the status text, the title is raised for every session, active or not.
		/// </summary>
		public void TitleChange_EventHandler(object sender, EventArgs e)
		{
			browserTitle = browser.DocumentTitle;
			raise_UpdateBrowserTitle_Event(browserTitle);
		}




		/// <summary>
		/// F5 reloads the browser that raised the key event.
		/// </summary>
		public void PreviewKeyDown_EventHandler(object sender, PreviewKeyDownEventArgs e)
		{
			if (e.KeyCode == Keys.F5)
			{
				((WebBrowser) sender).Refresh();
			}
		}




		/// <summary>
		/// Navigating, Navigated and DocumentCompleted all re-hook the error handler, so the
		/// document current at each stage gets it.
		/// </summary>
		public void Navigating_EventHandler(object sender, WebBrowserNavigatingEventArgs e)
		{
			HookDOMDocumentErrorEvent(sender);
		}




		public void Navigated_EventHandler(object sender, WebBrowserNavigatedEventArgs e)
		{
			HookDOMDocumentErrorEvent(sender);
		}




		public void DocumentCompleted_EventHandler(object sender, WebBrowserDocumentCompletedEventArgs e)
		{
			HookDOMDocumentErrorEvent(sender);
		}




		/// <summary>
		/// Attaches Window_Error to the current document window, if a document exists yet. Because
		/// that handler only sets Handled, attaching it again to the same window just repeats the
		/// same effect.
		/// </summary>
		public void HookDOMDocumentErrorEvent(object sender)
		{
			WebBrowser w_browser = null;

			w_browser = (WebBrowser) sender;

			if (w_browser.Document != null)
			{
				w_browser.Document.Window.Error += new HtmlElementErrorEventHandler(Window_Error);
			}
		}




		/// <summary>
		/// Runs on a thread-pool thread from System.Timers.Timer, not the UI thread, so the browser
		/// work is run on the browser's own thread. If the follow policy is on, loading is stopped and the
		/// partially loaded layout is still sent, but only when it differs from the last one sent.
		/// </summary>
		public void OnSiteTimeOut(object sender, System.Timers.ElapsedEventArgs e)
		{
			const bool TRUE = true;

			timer.Stop();

			if (GetFollowPolicy() == TRUE)
			{
				// Invoke blocks this timer thread until the UI thread has stopped the browser and,
				// if needed, sent the frame list. The Sleep below therefore starts only after that
				// work is done.
				browser.Invoke(new MethodInvoker(delegate
				{
					browser.Stop();

					if (HasFramelistChanged())
					{
						SendFrameList();
					}
				}));
			}

			System.Threading.Thread.Sleep(1000);
		}




		/// <summary>
		/// Resets every field to its empty state, then reads the optional BrowseTimeout value from
		/// the local machine key. The timer is created and wired to OnSiteTimeOut only when that
		/// value exists.
		/// </summary>
		private void InitialiseMemberVariables()
		{
			RegistryKey w_registryKey = null;
			object w_browseTimeout = null;
			int w_seconds;

			name = null;
			classroom = null;
			session = null;
			showToolBar = false;
			denyPopUpWindow = false;
			followPolicy = false;
			topLevelDisp = null;
			currentURL = null;
			firstURLLocation = null;
			locationURL = null;
			browserTitle = null;
			refreshURL = null;
			goBackButtonEnabled = false;
			goForwardButtonEnabled = false;
			stopButtonEnabled = false;
			refreshButtonEnabled = false;
			followButtonEnabled = false;
			settingsButtonEnabled = false;
			addressBagInitialized = false;
			canAddFrame = false;
			frameList = null;
			browser = null;
			tabPage = null;
			goHome = false;
			browserEnabled = false;
			disposed = false;
			browseTimeout = 60000;

			w_registryKey = Registry.LocalMachine.OpenSubKey(CMCCommon.CMCCommonDefs.GetSharedComponentsRegistryRoot() + @"\Browser Control", false);
			if (w_registryKey != null)
			{
				w_browseTimeout = w_registryKey.GetValue("BrowseTimeout");
				if (w_browseTimeout != null)
				{
					// The registry value is read as milliseconds; for example, 30000 gives a 30000
					// ms timer and the log line below reports 30 seconds.
					browseTimeout = int.Parse(w_browseTimeout.ToString());
					timer = new System.Timers.Timer(browseTimeout);
					timer.Elapsed += new System.Timers.ElapsedEventHandler(OnSiteTimeOut);
				}
			}

			// Integer division drops the remainder, so 1500 ms is logged as 1 second.
			w_seconds = browseTimeout / 1000;
			raise_WriteLog_Event("BeforeNavigate2() Setting browsing timeout to " + w_seconds.ToString() + " seconds");
		}




		/// <summary>
		/// True only when the event's sender equals the browser's top-level ActiveX object, which
		/// means the event came from the main document and not from a subframe.
		/// </summary>
		[return: MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
		private bool IsTopLevelDocument(object aTopLevelDisp, object aDisp)
		{
			return aTopLevelDisp.Equals(aDisp);
		}




		private void SendFrameList()
		{
			CCommandList w_commandList = null;
			string w_frameName = null;
			string w_frameURL = null;
			string w_postData = null;
			string w_header = null;
			int w_sessionCount;
			int w_index;

			w_commandList = new CCommandList();
			w_sessionCount = RequestSessionCount_Event();

			w_frameName = "";
			w_frameURL = "";
			w_postData = "";
			w_header = "";

			// The snapshot is taken before sending, so HasFramelistChanged later compares against
			// exactly what this call sent.
			CopyFramelist();

			w_commandList.AddCommand("CLEARFRAMES=1");

			for (w_index = 0; w_index < frameList.Count(); w_index++)
			{
				w_frameName = frameList.GetFrameName(w_index);
				w_frameURL = frameList.GetFrameURL(w_index);
				w_postData = frameList.GetFramePostData(w_index);
				w_header = frameList.GetFrameHeader(w_index);

				w_commandList.AddCommand("CREATEFRAME", w_frameName + "|" + w_frameURL + "|" + w_postData + "|" + w_header);

				w_frameName = "";
				w_frameURL = "";
				w_postData = "";
				w_header = "";
			}

			w_commandList.AddCommand("LOADFRAMES=1");

			// The classroom and session objects go along unchanged. The returned code is ignored.
			raise_SendCommandListToSession_Event(w_commandList, GetClassroomObject(), GetSessionObject());

			if (RequestActiveSession_Event().CompareTo(GetSessionName()) == 0)
			{
				SetRefreshButtonState(true);
				SetStopButtonState(false);
				raise_UpdateStopButtonState_Event(GetStopButtonState());
				raise_UpdateRefreshButtonState_Event(GetRefreshButtonState());
			}

			// Loading is treated as over, so the toolbar returns to Refresh on and Stop off for
			// the active session, and navigation is allowed again.
			SetBrowserEnabledState(true);
			raise_UnFocusAddressComboBox_Event();
		}




		/// <summary>
		/// Compares the two lists entry by entry in index order, on name, URL, header, dispatch
		/// object and post data. The same frames in a different order therefore count as a change,
		/// as does any difference in length.
		/// </summary>
		[return: MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
		private bool HasFramelistChanged()
		{
			int w_index;

			if (prevFrameList == null)
			{
				return true;
			}

			if (frameList.Count() != prevFrameList.Count())
			{
				return true;
			}

			for (w_index = 0; w_index < frameList.Count(); w_index++)
			{
				if (!frameList.GetFrameName(w_index).Equals(prevFrameList.GetFrameName(w_index)))
				{
					return true;
				}
				if (!frameList.GetFrameURL(w_index).Equals(prevFrameList.GetFrameURL(w_index)))
				{
					return true;
				}
				if (!frameList.GetFrameHeader(w_index).Equals(prevFrameList.GetFrameHeader(w_index)))
				{
					return true;
				}
				if (!frameList.GetFrameDisp(w_index).Equals(prevFrameList.GetFrameDisp(w_index)))
				{
					return true;
				}
				if (!frameList.GetFramePostData(w_index).Equals(prevFrameList.GetFramePostData(w_index)))
				{
					return true;
				}
			}

			return false;
		}




		/// <summary>
		/// Replaces prevFrameList with a new list copying every field of each frame, including its
		/// completed status, so later edits to frameList do not alter the snapshot.
		/// </summary>
		private void CopyFramelist()
		{
			int w_index;

			prevFrameList = new CFrameList();

			for (w_index = 0; w_index < frameList.Count(); w_index++)
			{
				prevFrameList.AddFrame(frameList.GetFrameName(w_index), frameList.GetFrameURL(w_index), frameList.GetFramePostData(w_index), frameList.GetFrameHeader(w_index), frameList.GetFrameDisp(w_index), frameList.GetFrameCompletedStatus(w_index));
			}
		}




		/// <summary>
		/// Stops the event from bubbling to parent elements and cancels its default action.
		/// </summary>
		[return: MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
		private bool Image_onclick(IHTMLEventObj e)
		{
			e.cancelBubble = true;
			e.returnValue = false;

			return false;
		}




		/// <summary>
		/// Marking script errors as handled stops the browser from showing its own script error
		/// dialog for this window.
		/// </summary>
		private void Window_Error(object sender, HtmlElementErrorEventArgs pEvtObj)
		{
			pEvtObj.Handled = true;
		}




		/// <summary>
		/// The IDocHostUIHandler members below are called by MSHTML once SetTabPage has registered
		/// this object. The empty ones return normally, so MSHTML receives success for them.
		/// </summary>
		public virtual void EnableModeless(int fEnable)
		{
		}

		/// <summary>
		/// Setting the out value to null leaves drag and clipboard data unfiltered.
		/// </summary>
		public virtual void FilterDataObject(MsHtmHstInterop.IDataObject pDO, ref MsHtmHstInterop.IDataObject ppDORet)
		{
			ppDORet = null;
		}

		/// <summary>
		/// No replacement drop target is supplied, so MSHTML keeps its own.
		/// </summary>
		public virtual void GetDropTarget(MsHtmHstInterop.IDropTarget pDropTarget, ref MsHtmHstInterop.IDropTarget ppDropTarget)
		{
			ppDropTarget = null;
		}

		/// <summary>
		/// No object is exposed to page script through window.external.
		/// </summary>
		public virtual void GetExternal(ref object ppDispatch)
		{
			ppDispatch = null;
		}

		public virtual void GetHostInfo(ref MsHtmHstInterop._DOCHOSTUIINFO pInfo)
		{
		}

		public virtual void GetOptionKeyPath(ref string pchKey, uint dw)
		{
			pchKey = null;
		}

		public virtual void HideUI()
		{
		}

		public virtual void OnDocWindowActivate(int fActivate)
		{
		}

		public virtual void OnFrameWindowActivate(int fActivate)
		{
		}

		public virtual void ResizeBorder(ref MsHtmHstInterop.tagRECT prcBorder, MsHtmHstInterop.IOleInPlaceUIWindow pUIWindow, int fRameWindow)
		{
		}

		/// <summary>
		/// Throwing a COMException with error code 0 makes interop return S_OK, which MSHTML reads
		/// as the host having shown its own menu, so the browser's default context menu never
		/// appears.
		/// </summary>
		public virtual void ShowContextMenu(uint dwID, ref MsHtmHstInterop.tagPOINT ppt, object pcmdtReserved, object pdispReserved)
		{
			throw new COMException("", 0);
		}

		public virtual void ShowUI(uint dwID, MsHtmHstInterop.IOleInPlaceActiveObject pActiveObject, MsHtmHstInterop.IOleCommandTarget pCommandTarget, MsHtmHstInterop.IOleInPlaceFrame pFrame, MsHtmHstInterop.IOleInPlaceUIWindow pDoc)
		{
		}

		public virtual void TranslateAccelerator(ref MsHtmHstInterop.tagMSG lpMsg, ref Guid pguidCmdGroup, uint nCmdID)
		{
		}

		/// <summary>
		/// Writes a debug line only; ppchURLOut is left untouched.
		/// </summary>
		public virtual void TranslateUrl(uint dwTranslate, ref ushort pchURLIn, IntPtr ppchURLOut)
		{
			System.Diagnostics.Debug.WriteLine("TranslateUrl");
		}

		public virtual void UpdateUI()
		{
		}




		/// <summary>
		/// Sends the URL held in elementURL to this session through SendElementToSession_Event,
		/// with the session name as the target.
		/// </summary>
		private void SessionOnClick(object sender, EventArgs e)
		{
			System.Diagnostics.Debug.WriteLine("SessionSend clicked");
			raise_SendElementToSession_Event(name, elementURL);
		}




		/// <summary>
		/// Sends the same elementURL to every session through SendElementToAll_Event.
		/// </summary>
		private void AllOnClick(object sender, EventArgs e)
		{
			System.Diagnostics.Debug.WriteLine("AllSend clicked");
			raise_SendElementToAll_Event(elementURL);
		}




		/// <summary>
		/// The disposed flag makes repeat calls do nothing. The frame list, browser and tab page
		/// are disposed in that order, and browser and tabPage are then cleared.
		/// </summary>
		private void ReleaseResources()
		{
			if (!disposed)
			{
				if (frameList != null)
				{
					frameList.Dispose();
				}

				if (browser != null)
				{
					browser.Dispose();
				}

				if (tabPage != null)
				{
					tabPage.Dispose();
				}

				browser = null;
				tabPage = null;
				disposed = true;
				GC.SuppressFinalize(this);
			}
		}




		/// <summary>
		/// With aDisposing false nothing is released, since every resource here is a managed
		/// object.
		/// </summary>
		protected virtual void Dispose([MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)] bool aDisposing)
		{
			if (aDisposing)
			{
				ReleaseResources();
			}
		}




		/// <summary>
		/// Releases everything through Dispose(true) and suppresses finalization.
		/// </summary>
		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}
	}
}
