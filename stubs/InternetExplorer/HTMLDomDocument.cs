// Stand-in for Internet Explorer's mshtml document and window objects. A document is a real
// page read from a file or URL and parsed by HtmlAgilityPack; frames load their own documents.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Runtime.InteropServices;
using HtmlAgilityPack;

namespace mshtml
{
    /// <summary>One page: the document, its elements (one wrapper object per node) and its layout.</summary>
    public class HTMLDocumentClass : HTMLDocument
    {
        internal const string BlankPage = "<html><head><title></title></head><body></body></html>";
        internal const int E_ACCESSDENIED = unchecked((int)0x80070005);
        internal const int RPC_E_DISCONNECTED = unchecked((int)0x80010108);

        internal readonly HtmlDocument Hap;
        internal readonly HTMLWindowClass Window;
        internal string Url;
        internal int Version;
        internal int DisconnectedHResult;
        internal HTMLElementClass Active;
        internal readonly object Sync = new object();
        internal readonly EventTargetData Events = new EventTargetData();
        internal readonly List<HTMLWindowClass> FrameWindows = new List<HTMLWindowClass>();
        private readonly Dictionary<HtmlNode, object> mobjWrappers = new Dictionary<HtmlNode, object>();
        private List<HtmlNode> mobjAll;
        private Dictionary<HtmlNode, int> mobjIndex;
        private int mintAllVersion = -1;
        private HTMLLayout mobjLayout;

        /// <summary>A blank document (about:blank) in a window of its own.</summary>
        public HTMLDocumentClass() : this(new HTMLWindowClass(null, null), "about:blank", BlankPage)
        {
        }

        internal HTMLDocumentClass(HTMLWindowClass objWindow, string strUrl, string strHtml)
        {
            Window = objWindow;
            Url = strUrl;
            Hap = new HtmlDocument();
            Hap.LoadHtml(strHtml ?? "");
            HTMLParse.Normalize(Hap);
            objWindow.Doc = this;
            LoadFrames();
        }

        #region Loading
        /// <summary>Reads the page at the URL (file path, file:, http(s):, about:blank) into the window.</summary>
        internal static HTMLDocumentClass Load(HTMLWindowClass objWindow, string strUrl, byte[] bytPostData = null, string strHeaders = null)
        {
            string strHtml;
            strUrl = HTMLParse.NormalizeUrl(strUrl);
            try
            {
                strHtml = HTMLParse.ReadPage(strUrl, bytPostData, strHeaders);
            }
            catch (Exception ex)
            {
                // A page that fails to load gets a short error page here, and the document keeps
                // the requested URL, unlike IE, which shows its own built-in error page.
                strHtml = "<html><head><title>This page can't be displayed</title></head><body><h1>This page can't be displayed</h1><p>" +
                          HtmlEntity.Entitize(ex.Message) + "</p></body></html>";
            }
            return new HTMLDocumentClass(objWindow, strUrl, strHtml);
        }

        private void LoadFrames()
        {
            int intDepth = 0;
            for (HTMLWindowClass w = Window.ParentWin; w != null; w = w.ParentWin) intDepth++;
            foreach (HtmlNode n in AllNodes())
            {
                if (n.Name != "frame" && n.Name != "iframe") continue;
                HTMLWindowClass objFrameWin = new HTMLWindowClass(Window, (HTMLElementClass)Wrap(n));
                FrameWindows.Add(objFrameWin);
                string strSrc = n.GetAttributeValue("src", "");
                if (strSrc == "" || intDepth > 8)
                    new HTMLDocumentClass(objFrameWin, "about:blank", BlankPage);
                else
                    Load(objFrameWin, HTMLParse.Resolve(Url, HtmlEntity.DeEntitize(strSrc)));
            }
        }

        /// <summary>Marks this document, its elements and its frames' documents as gone.</summary>
        internal void Disconnect(int intHResult)
        {
            DisconnectedHResult = intHResult;
            foreach (HTMLWindowClass w in FrameWindows)
                if (w.Doc != null) w.Doc.Disconnect(intHResult);
        }

        internal void Live()
        {
            if (DisconnectedHResult != 0)
                throw new COMException(DisconnectedHResult == RPC_E_DISCONNECTED
                    ? "The object invoked has disconnected from its clients."
                    : "Access is denied.", DisconnectedHResult);
        }
        #endregion

        #region Nodes
        internal object Wrap(HtmlNode n)
        {
            if (n == null) return null;
            if (n.NodeType == HtmlNodeType.Document) return this;
            object o;
            lock (Sync)
            {
                if (!mobjWrappers.TryGetValue(n, out o))
                {
                    if (n.NodeType == HtmlNodeType.Element) o = new HTMLElementClass(this, n);
                    else o = new HTMLDOMTextNodeClass(this, n);
                    mobjWrappers[n] = o;
                }
            }
            return o;
        }

        internal HTMLElementClass WrapElement(HtmlNode n)
        {
            return n != null && n.NodeType == HtmlNodeType.Element ? (HTMLElementClass)Wrap(n) : null;
        }

        internal void Changed()
        {
            HTMLParse.Normalize(Hap);
            Version++;
        }

        /// <summary>Every element in document order (the order of sourceIndex).</summary>
        internal List<HtmlNode> AllNodes()
        {
            lock (Sync)
            {
                if (mintAllVersion != Version || mobjAll == null)
                {
                    mobjAll = Hap.DocumentNode.Descendants().Where(n => n.NodeType == HtmlNodeType.Element).ToList();
                    mobjIndex = new Dictionary<HtmlNode, int>();
                    for (int i = 0; i < mobjAll.Count; i++) mobjIndex[mobjAll[i]] = i;
                    mintAllVersion = Version;
                }
                return mobjAll;
            }
        }

        internal int SourceIndexOf(HtmlNode n)
        {
            lock (Sync)
            {
                AllNodes();
                int i;
                return mobjIndex.TryGetValue(n, out i) ? i : -1;
            }
        }

        internal HTMLElementCollectionClass Collection(IEnumerable<HtmlNode> nodes)
        {
            return new HTMLElementCollectionClass(nodes.Select(n => (object)Wrap(n)).ToList());
        }

        internal HtmlNode HtmlNode { get { return Hap.DocumentNode.Element("html"); } }

        internal HtmlNode BodyNode
        {
            get
            {
                HtmlNode h = HtmlNode;
                return h == null ? null : (h.Element("body") ?? h.Element("frameset"));
            }
        }

        internal HTMLLayout Layout
        {
            get
            {
                System.Drawing.Size sz = Window.ViewSize;
                lock (Sync)
                {
                    if (mobjLayout == null || mobjLayout.Version != Version || mobjLayout.View != sz)
                        mobjLayout = new HTMLLayout(this, sz);
                    return mobjLayout;
                }
            }
        }
        #endregion

        #region IHTMLDocument2
        public IHTMLElementCollection all { get { Live(); return Collection(AllNodes()); } }
        public IHTMLElement body { get { Live(); return WrapElement(BodyNode); } }

        public string title
        {
            get
            {
                Live();
                HtmlNode t = AllNodes().FirstOrDefault(n => n.Name == "title");
                return t == null ? "" : HTMLParse.Collapse(HtmlEntity.DeEntitize(t.InnerText)).Trim();
            }
            set
            {
                Live();
                HtmlNode t = AllNodes().FirstOrDefault(n => n.Name == "title");
                if (t == null)
                {
                    t = Hap.CreateElement("title");
                    HtmlNode.Element("head").AppendChild(t);
                }
                t.RemoveAllChildren();
                t.AppendChild(Hap.CreateTextNode(HtmlEntity.Entitize(value ?? "")));
                Changed();
                if (Window.Browser != null && Window.ParentWin == null) Window.Browser.OnTitleChanged();
            }
        }

        public FramesCollection frames { get { Live(); return Window; } }
        public string url { get { Live(); return Url; } set { Live(); Window.navigate(value); } }

        public string domain
        {
            get
            {
                Live();
                Uri u;
                return Uri.TryCreate(Url, UriKind.Absolute, out u) && !u.IsFile ? u.Host : "";
            }
        }

        /// <summary>The title, or the last part of the URL when the page has none.</summary>
        public string nameProp
        {
            get
            {
                Live();
                string t = title;
                if (t != "") return t;
                Uri u;
                if (Uri.TryCreate(Url, UriKind.Absolute, out u))
                {
                    string s = u.IsFile ? Path.GetFileName(u.LocalPath) : u.Segments.LastOrDefault();
                    return string.IsNullOrEmpty(s) || s == "/" ? Url : Uri.UnescapeDataString(s);
                }
                return Url;
            }
        }

        public object onclick { get { return Events.Get("click"); } set { Live(); Events.Set("click", value); } }
        public object onkeydown { get { return Events.Get("keydown"); } set { Live(); Events.Set("keydown", value); } }
        public object onkeyup { get { return Events.Get("keyup"); } set { Live(); Events.Set("keyup", value); } }
        public object onkeypress { get { return Events.Get("keypress"); } set { Live(); Events.Set("keypress", value); } }
        public object onmouseup { get { return Events.Get("mouseup"); } set { Live(); Events.Set("mouseup", value); } }
        public object onmousedown { get { return Events.Get("mousedown"); } set { Live(); Events.Set("mousedown", value); } }
        public object onmousemove { get { return Events.Get("mousemove"); } set { Live(); Events.Set("mousemove", value); } }
        public object onmouseover { get { return Events.Get("mouseover"); } set { Live(); Events.Set("mouseover", value); } }
        public object onfocusin { get { return Events.Get("focusin"); } set { Live(); Events.Set("focusin", value); } }
        public object onfocusout { get { return Events.Get("focusout"); } set { Live(); Events.Set("focusout", value); } }

        public IHTMLWindow2 parentWindow { get { Live(); return Window; } }

        /// <summary>The deepest element at a point of the document's client area, or Nothing.</summary>
        internal IHTMLElement elementFromPoint(int x, int y)
        {
            Live();
            return WrapElement(Layout.ElementAt(x, y));
        }
        #endregion

        #region IHTMLDocument3/4
        public IHTMLElement documentElement { get { Live(); return WrapElement(HtmlNode); } }

        public IHTMLElementCollection getElementsByName(string v)
        {
            Live();
            return Collection(AllNodes().Where(n => string.Equals(n.GetAttributeValue("name", null), v, StringComparison.OrdinalIgnoreCase)));
        }

        public IHTMLElementCollection getElementsByTagName(string v)
        {
            Live();
            string t = (v ?? "").ToLowerInvariant();
            return Collection(AllNodes().Where(n => t == "*" || n.Name == t));
        }

        public IHTMLElement getElementById(string v)
        {
            Live();
            return WrapElement(AllNodes().FirstOrDefault(n => string.Equals(n.Id, v, StringComparison.OrdinalIgnoreCase))
                            ?? AllNodes().FirstOrDefault(n => string.Equals(n.GetAttributeValue("name", null), v, StringComparison.OrdinalIgnoreCase)));
        }

        /// <summary>True while this document's browser window is the active window and the page is shown in it.</summary>
        public bool hasFocus()
        {
            Live();
            HTMLWindowClass w = Window.TopWin;
            return w.Browser != null && w.Browser.HasFocus;
        }
        #endregion

        #region IHTMLDOMNode
        public int nodeType { get { Live(); return 9; } }
        public IHTMLDOMNode parentNode { get { Live(); return null; } }
        public bool hasChildNodes() { Live(); return HtmlNode != null; }
        public IHTMLDOMNode firstChild { get { Live(); return (IHTMLDOMNode)Wrap(HtmlNode); } }
        public IHTMLDOMNode previousSibling { get { Live(); return null; } }
        public IHTMLDOMNode nextSibling { get { Live(); return null; } }
        public object ownerDocument { get { Live(); return null; } }
        #endregion

        public override string ToString()
        {
            return "[object]";
        }
    }

    /// <summary>A window: the top window of a browser or a frame's window. It is its own frames collection, as in IE.</summary>
    public class HTMLWindowClass : IHTMLWindow2, IHTMLWindow3, IHTMLWindow4, FramesCollection
    {
        internal HTMLDocumentClass Doc;
        internal readonly HTMLWindowClass ParentWin;
        internal readonly HTMLElementClass FrameElem;
        internal SHDocVw.InternetExplorer Browser;
        internal List<HTMLWindowClass> Frames { get { return Doc == null ? new List<HTMLWindowClass>() : Doc.FrameWindows; } }
        internal volatile HTMLEventObjClass CurrentEvent;
        private string mstrName;

        internal HTMLWindowClass(HTMLWindowClass objParent, HTMLElementClass objFrameElem)
        {
            ParentWin = objParent;
            FrameElem = objFrameElem;
        }

        internal HTMLWindowClass TopWin
        {
            get
            {
                HTMLWindowClass w = this;
                while (w.ParentWin != null) w = w.ParentWin;
                return w;
            }
        }

        /// <summary>The size of the window's client area: the browser's page area, or the frame's box.</summary>
        internal System.Drawing.Size ViewSize
        {
            get
            {
                if (FrameElem != null)
                {
                    System.Drawing.Rectangle r = FrameElem.Doc.Layout.RectOf(FrameElem.Node);
                    return new System.Drawing.Size(Math.Max(r.Width, 0), Math.Max(r.Height, 0));
                }
                return Browser != null ? Browser.PageSize : new System.Drawing.Size(1000, 700);
            }
        }

        /// <summary>Screen position of the window's client area.</summary>
        internal System.Drawing.Point ScreenOrigin
        {
            get
            {
                if (FrameElem != null)
                {
                    System.Drawing.Point p = ParentWin.ScreenOrigin;
                    System.Drawing.Rectangle r = FrameElem.Doc.Layout.RectOf(FrameElem.Node);
                    return new System.Drawing.Point(p.X + r.X, p.Y + r.Y);
                }
                return Browser != null ? Browser.PageScreenOrigin : System.Drawing.Point.Empty;
            }
        }

        private void Live()
        {
            if (Doc != null) Doc.Live();
        }

        public FramesCollection frames { get { Live(); return this; } }

        public string name
        {
            get
            {
                Live();
                if (mstrName != null) return mstrName;
                return FrameElem == null ? "" : FrameElem.Node.GetAttributeValue("name", "");
            }
            set { Live(); mstrName = value ?? ""; }
        }

        public IHTMLWindow2 parent { get { Live(); return ParentWin ?? this; } }
        public IHTMLWindow2 top { get { Live(); return TopWin; } }
        public IHTMLDocument2 document { get { Live(); return Doc; } }
        public IHTMLEventObj @event { get { Live(); return CurrentEvent; } }
        public IHTMLScreen screen { get { Live(); return new HTMLScreenClass(); } }
        public int screenLeft { get { Live(); return ScreenOrigin.X; } }
        public int screenTop { get { Live(); return ScreenOrigin.Y; } }
        public IHTMLElement frameElement { get { Live(); return FrameElem; } }
        public int length { get { Live(); return Frames.Count; } }

        /// <summary>A frame's window by position (0-based) or by name.</summary>
        public object item(object pvarIndex)
        {
            Live();
            if (pvarIndex is string)
            {
                string s = (string)pvarIndex;
                return Frames.FirstOrDefault(w => string.Equals(w.name, s, StringComparison.OrdinalIgnoreCase));
            }
            int i = Convert.ToInt32(pvarIndex);
            if (i < 0 || i >= Frames.Count) throw new ArgumentException("Invalid index.");
            return Frames[i];
        }

        public IEnumerator GetEnumerator()
        {
            Live();
            return Frames.ToList().GetEnumerator();
        }

        /// <summary>Loads another page into this window: the browser navigates for its top window,
        /// a frame replaces its own document.</summary>
        public void navigate(string url)
        {
            Live();
            string strUrl = HTMLParse.Resolve(Doc == null ? null : Doc.Url, url);
            if (ParentWin == null && Browser != null)
            {
                Browser.Navigate2(strUrl);
                return;
            }
            HTMLDocumentClass objOld = Doc;
            HTMLDocumentClass.Load(this, strUrl);
            if (objOld != null) objOld.Disconnect(HTMLDocumentClass.E_ACCESSDENIED);
            HTMLWindowClass t = TopWin;
            if (t.Doc != null) t.Doc.Version++;
            if (t.Browser != null) t.Browser.Repaint();
        }

        public override string ToString()
        {
            return "[object Window]";
        }
    }

    /// <summary>The screen as a page sees it (the X display; 96 DPI, no scaling).</summary>
    public class HTMLScreenClass : IHTMLScreen, IHTMLScreen2
    {
        public int width { get { return System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width; } }
        public int height { get { return System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height; } }
        /// <summary>
        /// Both DPI values are fixed at 96 in this stub, whatever the display's settings, unlike
        /// IE, which reports the system's actual DPI.
        /// </summary>
        public int logicalXDPI { get { return 96; } }
        public int deviceXDPI { get { return 96; } }
    }

    /// <summary>A snapshot list of elements (IE's collections are live; the parts only read them at once).</summary>
    public class HTMLElementCollectionClass : IHTMLElementCollection
    {
        private readonly List<object> mobjItems;

        internal HTMLElementCollectionClass(List<object> objItems)
        {
            mobjItems = objItems;
        }

        public int length { get { return mobjItems.Count; } }

        /// <summary>By position (0-based), or by id/name: one element, or a collection when several
        /// match (then index picks one of them). Nothing when none.</summary>
        public object item(object name = null, object index = null)
        {
            if (name == null || name is System.Reflection.Missing || name is DBNull) name = 0;
            if (name is string)
            {
                string s = (string)name;
                List<object> m = mobjItems.Where(o => o is HTMLElementClass && (string.Equals(((HTMLElementClass)o).Node.Id, s, StringComparison.OrdinalIgnoreCase)
                                       || string.Equals(((HTMLElementClass)o).Node.GetAttributeValue("name", null), s, StringComparison.OrdinalIgnoreCase))).ToList();
                if (index != null && !(index is System.Reflection.Missing))
                {
                    int j = Convert.ToInt32(index);
                    return j >= 0 && j < m.Count ? m[j] : null;
                }
                if (m.Count == 0) return null;
                return m.Count == 1 ? m[0] : new HTMLElementCollectionClass(m);
            }
            int i = Convert.ToInt32(name);
            return i >= 0 && i < mobjItems.Count ? mobjItems[i] : null;
        }

        public object tags(object tagName)
        {
            string t = Convert.ToString(tagName).ToLowerInvariant();
            return new HTMLElementCollectionClass(mobjItems.Where(o => o is HTMLElementClass && ((HTMLElementClass)o).Node.Name == t).ToList());
        }

        public IEnumerator GetEnumerator()
        {
            return mobjItems.GetEnumerator();
        }
    }

    /// <summary>Reading, parsing and tidying pages as IE holds them.</summary>
    internal static class HTMLParse
    {
        internal static string NormalizeUrl(string strUrl)
        {
            strUrl = (strUrl ?? "").Trim();
            if (strUrl == "") return "about:blank";
            Uri u;
            if (Uri.TryCreate(strUrl, UriKind.Absolute, out u)) return u.IsFile ? u.AbsoluteUri : strUrl;
            if (File.Exists(strUrl)) return new Uri(Path.GetFullPath(strUrl)).AbsoluteUri;
            return "http://" + strUrl;
        }

        internal static string Resolve(string strBase, string strRel)
        {
            Uri b, u;
            strRel = (strRel ?? "").Trim();
            if (Uri.TryCreate(strRel, UriKind.Absolute, out u)) return u.IsFile ? u.AbsoluteUri : strRel;
            if (strBase != null && Uri.TryCreate(strBase, UriKind.Absolute, out b) && !strBase.StartsWith("about:", StringComparison.OrdinalIgnoreCase)
                && Uri.TryCreate(b, strRel, out u))
                return u.AbsoluteUri;
            return NormalizeUrl(strRel);
        }

        /// <summary>The page's text: a file's, or an HTTP GET's (a POST's when there is post data).</summary>
        internal static string ReadPage(string strUrl, byte[] bytPostData = null, string strHeaders = null)
        {
            if (strUrl.StartsWith("about:", StringComparison.OrdinalIgnoreCase)) return HTMLDocumentClass.BlankPage;
            Uri u = new Uri(strUrl);
            if (u.IsFile) return File.ReadAllText(u.LocalPath);
            using (WebClient c = new WebClient())
            {
                // Every HTTP response is decoded as UTF-8 in this stub, whatever charset its
                // headers or meta tags declare, unlike IE, which honours the page's declared
                // encoding.
                c.Encoding = System.Text.Encoding.UTF8;
                if (bytPostData == null) return c.DownloadString(u);
                foreach (string h in (strHeaders ?? "").Split(new[] { "\r\n" }, StringSplitOptions.RemoveEmptyEntries))
                {
                    int i = h.IndexOf(':');
                    if (i > 0) c.Headers[h.Substring(0, i).Trim()] = h.Substring(i + 1).Trim();
                }
                return System.Text.Encoding.UTF8.GetString(c.UploadData(u, "POST", bytPostData));
            }
        }

        private static readonly HashSet<string> TableSections = new HashSet<string> { "thead", "tbody", "tfoot" };

        /// <summary>Gives the tree IE's shape: HTML with HEAD and BODY (or FRAMESET), rows of a
        /// table inside a TBODY, no whitespace-only text and no comments (as IE 8 holds them).</summary>
        internal static void Normalize(HtmlDocument d)
        {
            HtmlNode root = d.DocumentNode;
            foreach (HtmlNode c in root.Descendants().Where(n => n.NodeType == HtmlNodeType.Comment
                        || (n.NodeType == HtmlNodeType.Text && string.IsNullOrWhiteSpace(n.InnerText)
                            && n.ParentNode != null && n.ParentNode.Name != "pre" && n.ParentNode.Name != "textarea")).ToList())
                c.Remove();

            HtmlNode html = root.Element("html");
            if (html == null)
            {
                html = d.CreateElement("html");
                foreach (HtmlNode c in root.ChildNodes.ToList())
                {
                    c.Remove();
                    html.AppendChild(c);
                }
                root.AppendChild(html);
            }
            foreach (HtmlNode c in root.ChildNodes.Where(n => n != html).ToList())
            {
                c.Remove();
                html.AppendChild(c);
            }
            HtmlNode head = html.Element("head");
            if (head == null)
            {
                head = d.CreateElement("head");
                html.PrependChild(head);
            }
            HtmlNode body = html.Element("body") ?? html.Element("frameset");
            if (body == null)
            {
                body = d.CreateElement("body");
                html.AppendChild(body);
            }
            foreach (HtmlNode c in html.ChildNodes.Where(n => n != head && n != body).ToList())
            {
                c.Remove();
                if (c.Name == "title" || c.Name == "meta" || c.Name == "link" || c.Name == "base" || (c.Name == "style" && body.Name == "body"))
                    head.AppendChild(c);
                else if (body.Name == "body")
                    body.AppendChild(c);
            }

            foreach (HtmlNode t in html.Descendants("table").ToList())
            {
                HtmlNode tbody = null;
                foreach (HtmlNode c in t.ChildNodes.ToList())
                {
                    if (c.Name == "tr")
                    {
                        if (tbody == null)
                        {
                            tbody = d.CreateElement("tbody");
                            t.InsertBefore(tbody, c);
                        }
                        c.Remove();
                        tbody.AppendChild(c);
                    }
                    else if (TableSections.Contains(c.Name) || c.Name == "caption" || c.Name == "colgroup" || c.Name == "col")
                        tbody = null;
                }
            }
        }

        internal static string Collapse(string s)
        {
            return System.Text.RegularExpressions.Regex.Replace(s ?? "", @"[ \t\r\n\f]+", " ");
        }
    }
}
