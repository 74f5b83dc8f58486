namespace NSessionInformation
{
	using System;
	using System.Collections;
	using System.Windows.Forms;

	using WebBrowserInterface;

	using NFrameList;

	using Microsoft.Win32;

	public partial class CSessionInformation
	{
		public delegate void delegateSetSessionText(string aText);

		/// <summary>
		/// Sets the session up: its own browser in a tab page that bears the session's name and
		/// holds the session object as its tag, the browser's events handled here, and the pop-up,
		/// toolbar and script error choices saved under the session's name (toolbar shown, pop-ups
		/// allowed and script errors hidden when none are saved). The new session goes home once
		/// shown. Returns 0.
		/// </summary>
		public int InitialiseSession(object aClassroom, object aSession, string aSessionName)
		{
			RegistryKey w_registryKey = null;
			TabPage w_tabPage = null;

			classroom = aClassroom;
			session = aSession;
			name = aSessionName;
			frameList = new CFrameList();
			siteDisps = new ArrayList();

			browser = new WebBrowserInterfaceForm();
			browser.Dock = DockStyle.Fill;
			w_tabPage = new TabPage(aSessionName);
			w_tabPage.Tag = aSession;
			w_tabPage.Controls.Add(browser);
			SetTabPage(w_tabPage);

			browser.BeforeNavigate2 += new WebBrowserBeforeNavigate2EventHandler(BeforeNavigate2_EventHandler);
			browser.NavigateComplete2 += new WebBrowserNavigateComplete2EventHandler(NavigateComplete2_EventHandler);
			browser.DocumentComplete += new WebBrowserDocumentCompleteEventHandler(DocumentComplete_EventHandler);
			browser.NewWindow3 += new WebBrowserNewWindow3EventHandler(NewWindow3_EventHandler);
			browser.StatusTextChanged += new EventHandler(StatusTextChange_EventHandler);
			browser.DocumentTitleChanged += new EventHandler(TitleChange_EventHandler);
			browser.PreviewKeyDown += new PreviewKeyDownEventHandler(PreviewKeyDown_EventHandler);
			browser.Navigating += new WebBrowserNavigatingEventHandler(Navigating_EventHandler);
			browser.Navigated += new WebBrowserNavigatedEventHandler(Navigated_EventHandler);
			browser.DocumentCompleted += new WebBrowserDocumentCompletedEventHandler(DocumentCompleted_EventHandler);
			browser.CanGoForwardChanged += new EventHandler(CanGoForwardChanged);
			browser.CanGoBackChanged += new EventHandler(CanGoBackChanged);

			w_registryKey = Registry.CurrentUser.CreateSubKey(CMCCommon.CMCCommonDefs.GetSharedComponentsRegistryRoot() + @"\Browser Control\SessionSettings");
			SetShowToolBar_NoSave((int) w_registryKey.GetValue(name + "_showToolbar", 1) == 1);
			SetDenyPopUpWindow_NoSave((int) w_registryKey.GetValue(name + "_BlockPopUp", 0) == 1);
			SetSuppressJavaScriptErrors_NoSave((int) w_registryKey.GetValue(name + "_SuppressErrors", 1) == 1);
			w_registryKey.Close();

			SetFollowButtonState(true);
			SetSettingsButtonState(true);
			SetGoHomeState(true);

			return 0;
		}

		/// <summary>
		/// Gives the images of the loaded document a context menu that sends the image to this
		/// session or to all sessions. A browser with no document is left as it is.
		/// </summary>
		public void HookDOMContextMenuEvent(object sender)
		{
			WebBrowser w_browser = sender as WebBrowser;

			if (w_browser != null && w_browser.Document != null)
			{
				w_browser.Document.ContextMenuShowing -= new HtmlElementEventHandler(Document_ContextMenuShowing);
				w_browser.Document.ContextMenuShowing += new HtmlElementEventHandler(Document_ContextMenuShowing);
			}
		}

		private void Document_ContextMenuShowing(object sender, HtmlElementEventArgs e)
		{
			HtmlElement w_element = ((HtmlDocument) sender).GetElementFromPoint(e.ClientMousePosition);
			ContextMenu w_contextMenu = null;

			if (w_element != null && w_element.TagName.ToUpperInvariant() == "IMG")
			{
				elementURL = w_element.GetAttribute("src");
				w_contextMenu = new ContextMenu();
				w_contextMenu.MenuItems.Add("Send to " + name, new EventHandler(SessionOnClick));
				w_contextMenu.MenuItems.Add("Send to all", new EventHandler(AllOnClick));
				w_contextMenu.Show(browser, e.ClientMousePosition);
				e.ReturnValue = false;
			}
		}
	}
}
