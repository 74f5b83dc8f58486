// Stand-in for WebBrowserInterface, the WebBrowser control that hosts Internet Explorer and raises its
// navigation events, which does not exist here: Mono's WebBrowser runs no engine. This one loads and
// draws no page. For each URL it is sent to it raises BeforeNavigate2 and Navigating at once, and
// NavigateComplete2, Navigated, DocumentComplete and DocumentCompleted when the page has "loaded", at the
// next tick of the message loop, unless Stop comes first. It keeps the history that Back and Forward
// walk, and a page's title is its URL. The control itself is the top-level document's dispatch object,
// the sender of its events. Home and Search go to Internet Explorer's "Start Page" and "Search Page"
// settings, else to about:blank.
using System;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using Microsoft.Win32;
using MsHtmHstInterop;

namespace WebBrowserInterface
{
    public delegate void WebBrowserBeforeNavigate2EventHandler(object sender, WebBrowserBeforeNavigate2EventArgs e);
    public delegate void WebBrowserNavigateComplete2EventHandler(object sender, WebBrowserNavigateComplete2EventArgs e);
    public delegate void WebBrowserDocumentCompleteEventHandler(object sender, WebBrowserDocumentCompleteEventArgs e);
    public delegate void WebBrowserNewWindow3EventHandler(object sender, WebBrowserNewWindow3EventArgs e);

    public class WebBrowserBeforeNavigate2EventArgs : EventArgs
    {
        public WebBrowserBeforeNavigate2EventArgs(string aUrl, string aTargetFrameName)
        {
            Url = aUrl;
            TargetFrameName = aTargetFrameName;
        }

        public string Url { get; private set; }
        public string TargetFrameName { get; private set; }
    }

    public class WebBrowserNavigateComplete2EventArgs : EventArgs
    {
        public WebBrowserNavigateComplete2EventArgs(string aUrl)
        {
            Url = aUrl;
        }

        public string Url { get; private set; }
    }

    public class WebBrowserDocumentCompleteEventArgs : EventArgs
    {
        public WebBrowserDocumentCompleteEventArgs(string aUrl)
        {
            Url = aUrl;
        }

        public string Url { get; private set; }
    }

    /// <summary>A page asks for a new window; Cancel keeps it from opening.</summary>
    public class WebBrowserNewWindow3EventArgs : CancelEventArgs
    {
        public WebBrowserNewWindow3EventArgs(string aBstrUrl)
        {
            BstrUrl = aBstrUrl;
        }

        public string BstrUrl { get; private set; }
    }

    public class WebBrowserInterfaceForm : WebBrowser
    {
        private readonly ArrayList m_History = new ArrayList();
        private int m_Current = -1;
        private string m_LoadingUrl;
        private int m_LoadingIndex;
        private WebBrowserReadyState m_ReadyState = WebBrowserReadyState.Uninitialized;
        private readonly Timer m_LoadTimer = new Timer();
        private readonly HostedDocument m_Document = new HostedDocument();

        public event WebBrowserBeforeNavigate2EventHandler BeforeNavigate2;
        public event WebBrowserNavigateComplete2EventHandler NavigateComplete2;
        public event WebBrowserDocumentCompleteEventHandler DocumentComplete;
        /// <summary>No page runs here, so no page asks for a window.</summary>
        public event WebBrowserNewWindow3EventHandler NewWindow3;

        public WebBrowserInterfaceForm()
        {
            m_LoadTimer.Interval = 1;
            m_LoadTimer.Tick += new EventHandler(LoadTimer_Tick);
        }

        public new object ActiveXInstance
        {
            get { return this; }
        }

        /// <summary>The document, which takes the host's UI handler.</summary>
        public new object Document
        {
            get { return m_Document; }
        }

        public new WebBrowserReadyState ReadyState
        {
            get { return m_ReadyState; }
        }

        public new bool CanGoBack
        {
            get { return m_Current > 0; }
        }

        public new bool CanGoForward
        {
            get { return m_Current < m_History.Count - 1; }
        }

        public new string DocumentTitle
        {
            get { return m_Current < 0 ? "" : (string)m_History[m_Current]; }
        }

        public override string StatusText
        {
            get { return m_ReadyState == WebBrowserReadyState.Loading ? "Opening page " + m_LoadingUrl : "Done"; }
        }

        /// <summary>Opens the URL; once loaded it follows the current page in the history.</summary>
        public new void Navigate(string urlString)
        {
            Load(urlString, m_Current + 1);
        }

        public new bool GoBack()
        {
            if (!CanGoBack)
                return false;
            Load((string)m_History[m_Current - 1], m_Current - 1);
            return true;
        }

        public new bool GoForward()
        {
            if (!CanGoForward)
                return false;
            Load((string)m_History[m_Current + 1], m_Current + 1);
            return true;
        }

        public new void GoHome()
        {
            Navigate(ExplorerSetting("Start Page"));
        }

        public new void GoSearch()
        {
            Navigate(ExplorerSetting("Search Page"));
        }

        /// <summary>Stops the page that is loading: it completes no more and stays out of the history.</summary>
        public new void Stop()
        {
            m_LoadTimer.Stop();
            m_ReadyState = WebBrowserReadyState.Interactive;
            OnStatusTextChanged(EventArgs.Empty);
        }

        /// <summary>Loads the current page again. It hides Control.Refresh, as the browser control's own Refresh
        /// does, so a repaint that Windows Forms asks for (a dialog disabling its owner) loads nothing.</summary>
        public new void Refresh()
        {
            if (m_Current >= 0)
                Load((string)m_History[m_Current], m_Current);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
                m_LoadTimer.Dispose();
            base.Dispose(disposing);
        }

        private void Load(string aUrl, int aHistoryIndex)
        {
            m_LoadTimer.Stop();
            m_LoadingUrl = aUrl;
            m_LoadingIndex = aHistoryIndex;
            m_ReadyState = WebBrowserReadyState.Loading;
            if (BeforeNavigate2 != null)
                BeforeNavigate2(ActiveXInstance, new WebBrowserBeforeNavigate2EventArgs(aUrl, ""));
            OnNavigating(new WebBrowserNavigatingEventArgs(ToUri(aUrl), ""));
            OnStatusTextChanged(EventArgs.Empty);
            m_LoadTimer.Start();
        }

        /// <summary>The page has loaded: it takes its place in the history, dropping what lay ahead of it.</summary>
        private void LoadTimer_Tick(object sender, EventArgs e)
        {
            bool w_couldGoBack = CanGoBack;
            bool w_couldGoForward = CanGoForward;
            string w_url = m_LoadingUrl;

            m_LoadTimer.Stop();
            if (m_LoadingIndex >= m_History.Count || !w_url.Equals(m_History[m_LoadingIndex]))
            {
                m_History.RemoveRange(m_LoadingIndex, m_History.Count - m_LoadingIndex);
                m_History.Add(w_url);
            }
            m_Current = m_LoadingIndex;
            if (NavigateComplete2 != null)
                NavigateComplete2(ActiveXInstance, new WebBrowserNavigateComplete2EventArgs(w_url));
            OnNavigated(new WebBrowserNavigatedEventArgs(ToUri(w_url)));
            if (CanGoBack != w_couldGoBack)
                OnCanGoBackChanged(EventArgs.Empty);
            if (CanGoForward != w_couldGoForward)
                OnCanGoForwardChanged(EventArgs.Empty);
            OnDocumentTitleChanged(EventArgs.Empty);
            m_ReadyState = WebBrowserReadyState.Complete;
            if (DocumentComplete != null)
                DocumentComplete(ActiveXInstance, new WebBrowserDocumentCompleteEventArgs(w_url));
            OnDocumentCompleted(new WebBrowserDocumentCompletedEventArgs(ToUri(w_url)));
            OnStatusTextChanged(EventArgs.Empty);
        }

        private static Uri ToUri(string aUrl)
        {
            Uri w_uri;
            Uri.TryCreate(aUrl, UriKind.Absolute, out w_uri);
            return w_uri;
        }

        private static string ExplorerSetting(string aName)
        {
            using (RegistryKey w_key = Registry.CurrentUser.OpenSubKey(@"Software\Microsoft\Internet Explorer\Main"))
            {
                object w_value = w_key == null ? null : w_key.GetValue(aName);
                return w_value == null ? "about:blank" : w_value.ToString();
            }
        }

        private class HostedDocument : ICustomDoc
        {
            private IDocHostUIHandler m_UIHandler;

            public void SetUIHandler(IDocHostUIHandler pUIHandler)
            {
                m_UIHandler = pUIHandler;
            }
        }
    }
}
