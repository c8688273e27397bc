// Stand-in for Internet Explorer's SHDocVw type library (the browser windows and the shell's list
// of them). IE is a host program: each InternetExplorer is a window of this process (an "IEFrame"
// with its "Internet Explorer_Server" page area) showing a real page (see mshtml).
// Note: QuataTia declares DShellWindowsEvents, DShellWindowsEvents_Event and their delegates in
// this namespace; ShellWindows raises its events through ShellWindowsEventHandler instead.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using mshtml;

namespace SHDocVw
{
    /// <summary>
    /// Imitates Internet Explorer's browser objects inside this process. Each InternetExplorer owns
    /// an HTML window and an IEFrameForm, adds itself to a static list read by ShellWindows when it
    /// is created, and leaves that list once its frame closes. Unlike IE, Navigate2 loads the page
    /// synchronously, so the navigation events it raises have all fired before the call returns.
    /// </summary>
    public enum tagREADYSTATE
    {
        READYSTATE_UNINITIALIZED = 0,
        READYSTATE_LOADING = 1,
        READYSTATE_LOADED = 2,
        READYSTATE_INTERACTIVE = 3,
        READYSTATE_COMPLETE = 4
    }

    public enum OLECMDID
    {
        OLECMDID_OPTICAL_ZOOM = 63
    }

    public enum OLECMDEXECOPT
    {
        OLECMDEXECOPT_DODEFAULT = 0,
        OLECMDEXECOPT_PROMPTUSER = 1,
        OLECMDEXECOPT_DONTPROMPTUSER = 2,
        OLECMDEXECOPT_SHOWHELP = 3
    }

    public delegate void DWebBrowserEvents2_BeforeNavigate2EventHandler(object pDisp, ref object URL, ref object Flags, ref object TargetFrameName, ref object PostData, ref object Headers, ref bool Cancel);
    public delegate void DWebBrowserEvents2_NavigateComplete2EventHandler(object pDisp, ref object URL);
    public delegate void DWebBrowserEvents2_DocumentCompleteEventHandler(object pDisp, ref object URL);
    public delegate void DWebBrowserEvents2_DownloadBeginEventHandler();
    public delegate void DWebBrowserEvents2_DownloadCompleteEventHandler();
    public delegate void DWebBrowserEvents2_ProgressChangeEventHandler(int Progress, int ProgressMax);
    public delegate void DWebBrowserEvents2_FileDownloadEventHandler(bool ActiveDocument, ref bool Cancel);
    public delegate void DWebBrowserEvents2_NewWindow2EventHandler(ref object ppDisp, ref bool Cancel);

    /// <summary>A browser's events as plain .NET events (IE raises them through connection points).</summary>
    public interface DWebBrowserEvents2_Event
    {
        event DWebBrowserEvents2_BeforeNavigate2EventHandler BeforeNavigate2;
        event DWebBrowserEvents2_NavigateComplete2EventHandler NavigateComplete2;
        event DWebBrowserEvents2_DocumentCompleteEventHandler DocumentComplete;
        event DWebBrowserEvents2_DownloadBeginEventHandler DownloadBegin;
        event DWebBrowserEvents2_DownloadCompleteEventHandler DownloadComplete;
        event DWebBrowserEvents2_ProgressChangeEventHandler ProgressChange;
        event DWebBrowserEvents2_FileDownloadEventHandler FileDownload;
        event DWebBrowserEvents2_NewWindow2EventHandler NewWindow2;
    }

    public interface IWebBrowser2
    {
        void GoBack();
        void GoForward();
        void Navigate(string URL, object Flags = null, object TargetFrameName = null, object PostData = null, object Headers = null);
        void Navigate2(object URL, object Flags = null, object TargetFrameName = null, object PostData = null, object Headers = null);
        void Refresh();
        void Refresh2(ref object Level);
        void GoHome();
        void Stop();
        void Quit();
        void ExecWB(OLECMDID cmdID, OLECMDEXECOPT cmdexecopt, object pvaIn = null, object pvaOut = null);
        object Application { get; }
        object Document { get; }
        string Type { get; }
        int Left { get; set; }
        int Top { get; set; }
        int Width { get; set; }
        int Height { get; set; }
        string LocationName { get; }
        string LocationURL { get; }
        bool Busy { get; }
        string Name { get; }
        int HWND { get; }
        string FullName { get; }
        string Path { get; }
        bool Visible { get; set; }
        bool AddressBar { get; set; }
        bool FullScreen { get; set; }
        bool Silent { get; set; }
        bool RegisterAsBrowser { get; set; }
        bool RegisterAsDropTarget { get; set; }
        tagREADYSTATE ReadyState { get; }
    }

    /// <summary>A browser control (IE's tab) with its events.</summary>
    public interface WebBrowser : IWebBrowser2, DWebBrowserEvents2_Event
    {
    }

    /// <summary>The same browser through its first version's interface.</summary>
    public interface WebBrowser_V1 : IWebBrowser2
    {
    }

    /// <summary>One Internet Explorer window ("New InternetExplorer" or CreateObject("InternetExplorer.Application")
    /// opens one, hidden until Visible is set). It is listed by ShellWindows until Quit or its window is closed.</summary>
    [ProgId("InternetExplorer.Application")]
    [ComVisible(true)]
    public class InternetExplorer : WebBrowser, WebBrowser_V1
    {
        private readonly HTMLWindowClass mobjWindow;
        private readonly IEFrameForm mobjForm;
        private readonly List<string> mobjHistory = new List<string>();
        private int mintHistoryPos = -1;
        private bool mblnQuit;
        private bool mblnBusy;
        private bool mblnAddressBar = true;
        private bool mblnFullScreen;
        private bool mblnSilent;
        private bool mblnRegisterAsBrowser = true;
        private bool mblnRegisterAsDropTarget = true;
        private tagREADYSTATE mvenmReadyState = tagREADYSTATE.READYSTATE_UNINITIALIZED;
        internal int Zoom = 100;
        internal int Cookie;
        internal volatile bool HasFocus;

        public event DWebBrowserEvents2_BeforeNavigate2EventHandler BeforeNavigate2;
        public event DWebBrowserEvents2_NavigateComplete2EventHandler NavigateComplete2;
        public event DWebBrowserEvents2_DocumentCompleteEventHandler DocumentComplete;
        public event DWebBrowserEvents2_DownloadBeginEventHandler DownloadBegin;
        public event DWebBrowserEvents2_DownloadCompleteEventHandler DownloadComplete;
        public event DWebBrowserEvents2_ProgressChangeEventHandler ProgressChange;
        public event DWebBrowserEvents2_FileDownloadEventHandler FileDownload;
        public event DWebBrowserEvents2_NewWindow2EventHandler NewWindow2;

        public InternetExplorer()
        {
            mobjWindow = new HTMLWindowClass(null, null);
            mobjWindow.Browser = this;
            new HTMLDocumentClass(mobjWindow, "about:blank", HTMLDocumentClass.BlankPage);
            mobjForm = IEHost.Create(() => new IEFrameForm(this));
            mvenmReadyState = tagREADYSTATE.READYSTATE_COMPLETE;
            ShellWindows.Register(this);
        }

        internal HTMLDocumentClass Doc { get { return mobjWindow.Doc; } }

        /// <summary>The open browser that a window belongs to (its IEFrame, Frame Tab, TabWindowClass,
        /// Shell DocObject View or Internet Explorer_Server window), or Nothing. This is what IE's
        /// WM_HTML_GETOBJECT message with ObjectFromLresult gives for a page window.</summary>
        public static InternetExplorer FromWindowHandle(IntPtr hwnd)
        {
            if (hwnd == IntPtr.Zero) return null;
            foreach (InternetExplorer ie in new ShellWindows())
                if (ie.mobjForm.OwnsWindow(hwnd)) return ie;
            return null;
        }

        private void Live()
        {
            if (mblnQuit) throw new COMException("The object invoked has disconnected from its clients.", HTMLDocumentClass.RPC_E_DISCONNECTED);
        }

        #region Page area (for mshtml)
        internal Size PageSize { get { return mobjForm.PageSize; } }
        internal Point PageScreenOrigin { get { return mobjForm.PageScreenOrigin; } }

        internal void Repaint()
        {
            mobjForm.RefreshPage();
        }

        internal void FocusPage()
        {
            IEHost.On(mobjForm, () => mobjForm.FocusPage());
        }

        internal void OnTitleChanged()
        {
            mobjForm.ShowPage();
        }
        #endregion

        #region Navigation
        public void Navigate(string URL, object Flags = null, object TargetFrameName = null, object PostData = null, object Headers = null)
        {
            Navigate2(URL, Flags, TargetFrameName, PostData, Headers);
        }

        /// <summary>Loads the page (a path, file:, http(s): or about:blank), raising BeforeNavigate2 (which may
        /// cancel), DownloadBegin, NavigateComplete2, DownloadComplete and DocumentComplete as IE does.</summary>
        public void Navigate2(object URL, object Flags = null, object TargetFrameName = null, object PostData = null, object Headers = null)
        {
            Live();
            Go(Convert.ToString(URL), Flags, TargetFrameName, PostData, Headers, true);
        }

        private void Go(string strUrl, object objFlags, object objTarget, object objPostData, object objHeaders, bool blnAddToHistory)
        {
            object u = HTMLParse.NormalizeUrl(strUrl);
            bool blnCancel = false;
            // BeforeNavigate2 always gets this browser as pDisp, even when the navigation then
            // goes to a named frame; IE passes that frame's own browser object instead.
            if (BeforeNavigate2 != null) BeforeNavigate2(this, ref u, ref objFlags, ref objTarget, ref objPostData, ref objHeaders, ref blnCancel);
            if (blnCancel) return;
            // A target name that matches no frame makes this window navigate here, whereas IE
            // opens a new window with that name. Flags only reach BeforeNavigate2, while IE acts
            // on flags such as navOpenInNewWindow.
            string strTarget = objTarget == null || objTarget is System.Reflection.Missing ? "" : Convert.ToString(objTarget);
            if (strTarget != "")
            {
                HTMLWindowClass f = FindFrame(mobjWindow, strTarget);
                if (f != null)
                {
                    f.navigate(Convert.ToString(u));
                    return;
                }
            }
            mblnBusy = true;
            mvenmReadyState = tagREADYSTATE.READYSTATE_LOADING;
            try
            {
                if (DownloadBegin != null) DownloadBegin();
                if (ProgressChange != null) ProgressChange(0, 100);
                string strUrl2 = Convert.ToString(u);
                // IE decides this from the response's content type and headers rather than the
                // URL's extension, and shows its download dialog unless FileDownload cancels. Here
                // the cancel flag is never read and nothing is saved, so only the events are
                // raised.
                if (IsDownload(strUrl2))
                {
                    bool blnCancelDownload = false;
                    if (FileDownload != null) FileDownload(false, ref blnCancelDownload);
                    if (DownloadComplete != null) DownloadComplete();
                    return;
                }
                HTMLDocumentClass objOld = Doc;
                HTMLDocumentClass.Load(mobjWindow, strUrl2, objPostData as byte[], objHeaders as string);
                objOld.Disconnect(HTMLDocumentClass.E_ACCESSDENIED);
                if (blnAddToHistory)
                {
                    if (mintHistoryPos + 1 < mobjHistory.Count) mobjHistory.RemoveRange(mintHistoryPos + 1, mobjHistory.Count - mintHistoryPos - 1);
                    mobjHistory.Add(Doc.Url);
                    mintHistoryPos = mobjHistory.Count - 1;
                }
                mvenmReadyState = tagREADYSTATE.READYSTATE_INTERACTIVE;
                object objUrl = Doc.Url;
                if (NavigateComplete2 != null) NavigateComplete2(this, ref objUrl);
                OnTitleChanged();
                if (ProgressChange != null) ProgressChange(100, 100);
                if (DownloadComplete != null) DownloadComplete();
            }
            finally
            {
                mvenmReadyState = tagREADYSTATE.READYSTATE_COMPLETE;
                mblnBusy = false;
            }
            object objDocUrl = Doc.Url;
            if (DocumentComplete != null) DocumentComplete(this, ref objDocUrl);
        }

        /// <summary>Files IE hands to its download dialog instead of showing them.</summary>
        private static bool IsDownload(string strUrl)
        {
            string strExt = System.IO.Path.GetExtension(new Uri(strUrl).AbsolutePath).ToLowerInvariant();
            return new[] { ".zip", ".exe", ".msi", ".pdf", ".doc", ".docx", ".xls", ".xlsx", ".csv", ".gz", ".7z", ".rar", ".iso" }.Contains(strExt);
        }

        private static HTMLWindowClass FindFrame(HTMLWindowClass w, string strName)
        {
            foreach (HTMLWindowClass f in w.Frames)
            {
                if (string.Equals(f.name, strName, StringComparison.OrdinalIgnoreCase)) return f;
                HTMLWindowClass g = FindFrame(f, strName);
                if (g != null) return g;
            }
            return null;
        }

        /// <summary>A link or form that targets a new window: NewWindow2 may cancel it or hand the browser to use.</summary>
        internal void OpenNewWindow(string strUrl)
        {
            object objNew = null;
            bool blnCancel = false;
            if (NewWindow2 != null) NewWindow2(ref objNew, ref blnCancel);
            if (blnCancel) return;
            InternetExplorer ie = objNew as InternetExplorer ?? new InternetExplorer();
            ie.Visible = true;
            ie.Navigate2(strUrl);
        }

        public void GoBack()
        {
            Live();
            if (mintHistoryPos <= 0) throw new COMException("Unspecified error", unchecked((int)0x80004005));
            mintHistoryPos--;
            Go(mobjHistory[mintHistoryPos], null, null, null, null, false);
        }

        public void GoForward()
        {
            Live();
            if (mintHistoryPos + 1 >= mobjHistory.Count) throw new COMException("Unspecified error", unchecked((int)0x80004005));
            mintHistoryPos++;
            Go(mobjHistory[mintHistoryPos], null, null, null, null, false);
        }

        public void Refresh()
        {
            Live();
            Go(Doc.Url, null, null, null, null, false);
        }

        /// <summary>Every level reloads the page from its source here (there is no cache).</summary>
        public void Refresh2(ref object Level)
        {
            Refresh();
        }

        /// <summary>The home page of this host is about:blank.</summary>
        public void GoHome()
        {
            Live();
            Navigate2("about:blank");
        }

        /// <summary>Pages load at once here, so there is never a download left to stop.</summary>
        public void Stop()
        {
            Live();
            mvenmReadyState = tagREADYSTATE.READYSTATE_COMPLETE;
            mblnBusy = false;
        }

        /// <summary>Closes the window: the browser leaves ShellWindows and its objects disconnect.</summary>
        public void Quit()
        {
            Live();
            IEHost.On(mobjForm, () => { mobjForm.Close(); return true; });
        }

        /// <summary>Called once the frame window is gone, whether by Quit or by the user closing it.</summary>
        internal void Closed()
        {
            if (mblnQuit) return;
            mblnQuit = true;
            Doc.Disconnect(HTMLDocumentClass.RPC_E_DISCONNECTED);
            ShellWindows.Revoke(this);
        }

        public void ExecWB(OLECMDID cmdID, OLECMDEXECOPT cmdexecopt, object pvaIn = null, object pvaOut = null)
        {
            Live();
            // Only OLECMDID_OPTICAL_ZOOM has an effect here, and cmdexecopt is ignored; any other
            // command returns without doing anything, where IE would carry it out (printing,
            // saving and so on).
            switch (cmdID)
            {
                case OLECMDID.OLECMDID_OPTICAL_ZOOM:
                    if (pvaIn != null && !(pvaIn is System.Reflection.Missing)) Zoom = Math.Max(10, Math.Min(1000, Convert.ToInt32(pvaIn)));
                    Repaint();
                    break;
            }
        }
        #endregion

        #region Properties
        public object Application { get { Live(); return this; } }
        public object Document { get { Live(); return Doc; } }
        public string Type { get { Live(); return "HTML Document"; } }
        public int Left { get { Live(); return mobjForm.FrameBounds.X; } set { Live(); SetBounds(r => new Rectangle(value, r.Y, r.Width, r.Height)); } }
        public int Top { get { Live(); return mobjForm.FrameBounds.Y; } set { Live(); SetBounds(r => new Rectangle(r.X, value, r.Width, r.Height)); } }
        public int Width { get { Live(); return mobjForm.FrameBounds.Width; } set { Live(); SetBounds(r => new Rectangle(r.X, r.Y, value, r.Height)); } }
        public int Height { get { Live(); return mobjForm.FrameBounds.Height; } set { Live(); SetBounds(r => new Rectangle(r.X, r.Y, r.Width, value)); } }

        private void SetBounds(Func<Rectangle, Rectangle> f)
        {
            IEHost.On(mobjForm, () => { mobjForm.Bounds = f(mobjForm.Bounds); return true; });
        }

        /// <summary>The page's title, or its URL when it has none.</summary>
        public string LocationName { get { Live(); return Doc.title != "" ? Doc.title : Doc.Url; } }
        public string LocationURL { get { Live(); return Doc.Url; } }
        public bool Busy { get { Live(); return mblnBusy; } }
        public string Name { get { Live(); return "Internet Explorer"; } }
        public int HWND { get { Live(); return mobjForm.FrameHandle.ToInt32(); } }

        /// <summary>The program file of the browser (this stand-in's assembly).</summary>
        public string FullName { get { Live(); return typeof(InternetExplorer).Assembly.Location; } }
        public string Path { get { Live(); return System.IO.Path.GetDirectoryName(FullName) + System.IO.Path.DirectorySeparatorChar; } }

        public bool Visible
        {
            get { Live(); return mobjForm.FrameVisible; }
            set
            {
                Live();
                if (value == mobjForm.FrameVisible) return;
                IEHost.On(mobjForm, () => { mobjForm.Visible = value; return true; });
            }
        }

        public bool AddressBar
        {
            get { Live(); return mblnAddressBar; }
            set { Live(); mblnAddressBar = value; IEHost.On(mobjForm, () => { mobjForm.ShowAddressBar(value); return true; }); }
        }

        public bool FullScreen
        {
            get { Live(); return mblnFullScreen; }
            set
            {
                Live();
                mblnFullScreen = value;
                IEHost.On(mobjForm, () => { mobjForm.SetFullScreen(value); return true; });
            }
        }

        /// <summary>IE shows no dialogs when set; this stand-in shows none anyway.</summary>
        public bool Silent { get { Live(); return mblnSilent; } set { Live(); mblnSilent = value; } }
        /// <summary>
        /// Both values are only stored here; in IE they decide whether the window can be found as a
        /// named navigation target and whether it accepts dropped files.
        /// </summary>
        public bool RegisterAsBrowser { get { Live(); return mblnRegisterAsBrowser; } set { Live(); mblnRegisterAsBrowser = value; } }
        public bool RegisterAsDropTarget { get { Live(); return mblnRegisterAsDropTarget; } set { Live(); mblnRegisterAsDropTarget = value; } }

        public tagREADYSTATE ReadyState { get { Live(); return mvenmReadyState; } }
        #endregion
    }

    public delegate void ShellWindowsEventHandler(int lCookie);

    /// <summary>The shell's list of open browser windows, oldest first (a new one is the last item).
    /// WindowRegistered and WindowRevoked are raised on every ShellWindows object as windows open and close.</summary>
    public class ShellWindows : IEnumerable
    {
        /// <summary>
        /// Only InternetExplorer objects created in this process are listed, whereas the shell's
        /// real list also holds File Explorer folder windows and browsers of other processes.
        /// </summary>
        private static readonly List<InternetExplorer> Open = new List<InternetExplorer>();
        private static readonly List<WeakReference> Instances = new List<WeakReference>();
        private static int NextCookie;

        public event ShellWindowsEventHandler WindowRegistered;
        public event ShellWindowsEventHandler WindowRevoked;

        public ShellWindows()
        {
            lock (Instances) Instances.Add(new WeakReference(this));
        }

        public int Count
        {
            get { lock (Open) return Open.Count; }
        }

        /// <summary>The browser at a position (0-based), or Nothing.</summary>
        public object Item(object index = null)
        {
            int i = index == null || index is System.Reflection.Missing ? 0 : Convert.ToInt32(index);
            lock (Open) return i >= 0 && i < Open.Count ? Open[i] : null;
        }

        public IEnumerator GetEnumerator()
        {
            lock (Open) return Open.ToList().GetEnumerator();
        }

        private static List<ShellWindows> Alive()
        {
            lock (Instances)
            {
                Instances.RemoveAll(w => !w.IsAlive);
                return Instances.Select(w => w.Target as ShellWindows).Where(s => s != null).ToList();
            }
        }

        internal static void Register(InternetExplorer ie)
        {
            lock (Open)
            {
                ie.Cookie = ++NextCookie;
                Open.Add(ie);
            }
            foreach (ShellWindows s in Alive())
                if (s.WindowRegistered != null) s.WindowRegistered(ie.Cookie);
        }

        internal static void Revoke(InternetExplorer ie)
        {
            lock (Open)
            {
                if (!Open.Remove(ie)) return;
            }
            foreach (ShellWindows s in Alive())
                if (s.WindowRevoked != null) s.WindowRevoked(ie.Cookie);
        }
    }
}
