// Stand-in for Internet Explorer's mshtml events: event properties hold handler objects (a
// delegate, or an object whose [DispId(0)] method IE would call through IDispatch), and a fired
// event calls them from the element up to the document with window.event set.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Text;
using HtmlAgilityPack;

namespace mshtml
{
    /// <summary>The event properties (onclick, ...) of one element or document.</summary>
    internal sealed class EventTargetData
    {
        private readonly Dictionary<string, object> mobjHandlers = new Dictionary<string, object>();

        internal object Get(string strType)
        {
            lock (mobjHandlers)
            {
                object h;
                return mobjHandlers.TryGetValue(strType, out h) ? h : null;
            }
        }

        internal void Set(string strType, object objHandler)
        {
            lock (mobjHandlers)
            {
                if (objHandler == null || objHandler is DBNull) mobjHandlers.Remove(strType);
                else mobjHandlers[strType] = objHandler;
            }
        }
    }

    /// <summary>window.event while an event is being handled.</summary>
    public class HTMLEventObjClass : IHTMLEventObj
    {
        internal HTMLElementClass Src;
        internal HTMLElementClass From;
        internal string EventType = "";
        internal int DocX, DocY;
        private Point mptScreenOrigin;

        internal static HTMLEventObjClass Mouse(HTMLElementClass objSrc, string strType, int intButton, int intDocX, int intDocY)
        {
            HTMLEventObjClass e = new HTMLEventObjClass();
            e.Src = objSrc;
            e.EventType = strType;
            e.button = intButton;
            e.DocX = intDocX;
            e.DocY = intDocY;
            e.mptScreenOrigin = objSrc.Doc.Window.ScreenOrigin;
            return e;
        }

        internal static HTMLEventObjClass Key(HTMLElementClass objSrc, string strType, int intKeyCode, bool blnShift, bool blnCtrl, bool blnAlt)
        {
            Rectangle r = objSrc.Rect;
            HTMLEventObjClass e = Mouse(objSrc, strType, 0, r.X, r.Y);
            e.keyCode = intKeyCode;
            e.shiftKey = blnShift;
            e.ctrlKey = blnCtrl;
            e.altKey = blnAlt;
            return e;
        }

        internal void CopyFrom(HTMLEventObjClass s)
        {
            altKey = s.altKey;
            ctrlKey = s.ctrlKey;
            shiftKey = s.shiftKey;
            keyCode = s.keyCode;
            button = s.button;
            From = s.From;
            if (s.Src != null)
            {
                DocX = s.DocX;
                DocY = s.DocY;
                mptScreenOrigin = s.mptScreenOrigin;
            }
        }

        public IHTMLElement srcElement { get { return Src; } }
        public bool altKey { get; internal set; }
        public bool ctrlKey { get; internal set; }
        public bool shiftKey { get; internal set; }
        public object returnValue { get; set; }
        public bool cancelBubble { get; set; }
        public IHTMLElement fromElement { get { return From; } }
        public int keyCode { get; set; }
        public int button { get; internal set; }
        public string type { get { return EventType; } }
        /// <summary>
        /// x and y give the same as clientX and clientY here, while in IE they are measured from
        /// the nearest relatively positioned parent.
        /// </summary>
        public int x { get { return clientX; } }
        public int y { get { return clientY; } }
        public int clientX { get { return DocX; } }
        public int clientY { get { return DocY; } }
        public int offsetX { get { return Src == null ? DocX : DocX - Src.Rect.X; } }
        public int offsetY { get { return Src == null ? DocY : DocY - Src.Rect.Y; } }
        public int screenX { get { return mptScreenOrigin.X + clientX; } }
        public int screenY { get { return mptScreenOrigin.Y + clientY; } }
    }

    internal static class HTMLEvents
    {
        private static readonly HashSet<string> NotBubbling = new HashSet<string> { "focus", "blur", "load", "unload", "mouseenter", "mouseleave", "readystatechange" };

        /// <summary>Calls the handlers from the element up through its parents to the document
        /// (only the element's for events that do not bubble). False when a handler cancelled it.</summary>
        internal static bool Fire(HTMLElementClass objTarget, HTMLEventObjClass e)
        {
            HTMLDocumentClass d = objTarget.Doc;
            HTMLWindowClass w = d.Window;
            HTMLEventObjClass objPrev = w.CurrentEvent;
            bool blnBubbles = !NotBubbling.Contains(e.EventType);
            w.CurrentEvent = e;
            try
            {
                for (HtmlNode n = objTarget.Node; n != null && n.NodeType == HtmlNodeType.Element; n = n.ParentNode)
                {
                    Call(d.WrapElement(n).Events, e);
                    if (!blnBubbles || e.cancelBubble) break;
                }
                if (blnBubbles && !e.cancelBubble && objTarget.Node.OwnerDocument == d.Hap && IsInDocument(objTarget.Node)) Call(d.Events, e);
            }
            finally
            {
                w.CurrentEvent = objPrev;
            }
            if (d.Window.TopWin.Browser != null) d.Window.TopWin.Browser.Repaint();
            return !(e.returnValue is bool && !(bool)e.returnValue);
        }

        private static bool IsInDocument(HtmlNode n)
        {
            while (n.ParentNode != null) n = n.ParentNode;
            return n.NodeType == HtmlNodeType.Document;
        }

        private static void Call(EventTargetData t, HTMLEventObjClass e)
        {
            object r = Invoke(t.Get(e.EventType), e);
            if (r is bool && !(bool)r) e.returnValue = false;
        }

        /// <summary>Calls a handler object as IE does through IDispatch: its default member
        /// (DISPID 0), with the event object when it takes an argument.</summary>
        internal static object Invoke(object objHandler, HTMLEventObjClass e)
        {
            if (objHandler == null || objHandler is string || objHandler is DBNull) return null;
            MethodInfo m;
            object objTarget = objHandler;
            Delegate dlg = objHandler as Delegate;
            if (dlg != null)
            {
                m = dlg.Method;
                objTarget = null;
            }
            else
            {
                Type t = objHandler.GetType();
                m = t.GetMethods(BindingFlags.Public | BindingFlags.Instance)
                     .FirstOrDefault(mi => mi.GetCustomAttributes(typeof(DispIdAttribute), true).Cast<DispIdAttribute>().Any(a => a.Value == 0));
                if (m == null)
                {
                    DefaultMemberAttribute dm = (DefaultMemberAttribute)Attribute.GetCustomAttribute(t, typeof(DefaultMemberAttribute));
                    if (dm != null) m = t.GetMethods(BindingFlags.Public | BindingFlags.Instance).FirstOrDefault(mi => mi.Name == dm.MemberName);
                }
                if (m == null) return null;
            }
            object[] args = m.GetParameters().Length == 0 ? null : new object[] { e };
            try
            {
                return dlg != null ? dlg.DynamicInvoke(args) : m.Invoke(objTarget, args);
            }
            catch (TargetInvocationException ex)
            {
                // A failing handler is a script error in IE: reported, and the page goes on.
                System.Diagnostics.Trace.WriteLine("mshtml: event handler failed: " + ex.InnerException);
                return null;
            }
        }

        /// <summary>Moves the focus: focusout and blur on the element before, focusin and focus on the new one.</summary>
        internal static void Focus(HTMLDocumentClass d, HTMLElementClass objNew)
        {
            HTMLElementClass objOld = d.Active;
            if (objOld == objNew) return;
            d.Active = objNew;
            if (objOld != null)
            {
                Rectangle r = objOld.Rect;
                HTMLEventObjClass e = HTMLEventObjClass.Mouse(objOld, "focusout", 0, r.X, r.Y);
                Fire(objOld, e);
                Fire(objOld, HTMLEventObjClass.Mouse(objOld, "blur", 0, r.X, r.Y));
            }
            if (objNew != null)
            {
                Rectangle r = objNew.Rect;
                HTMLEventObjClass e = HTMLEventObjClass.Mouse(objNew, "focusin", 0, r.X, r.Y);
                e.From = objOld;
                Fire(objNew, e);
                Fire(objNew, HTMLEventObjClass.Mouse(objNew, "focus", 0, r.X, r.Y));
            }
        }

        /// <summary>A click at a point of the element's document: onclick, then what the click does
        /// (a check box or radio changes, a link is followed, a form is submitted).</summary>
        internal static void UserClick(HTMLElementClass objElem, int intDocX, int intDocY)
        {
            if (objElem.isDisabled) return;
            bool blnBox = objElem.Tag == "input" && (objElem.type == "checkbox" || objElem.type == "radio");
            bool blnOld = objElem.@checked;
            if (blnBox) objElem.@checked = objElem.type == "radio" || !blnOld;
            if (!Fire(objElem, HTMLEventObjClass.Mouse(objElem, "click", 0, intDocX, intDocY)))
            {
                if (blnBox) objElem.@checked = blnOld;
                return;
            }
            DefaultClick(objElem);
        }

        /// <summary>What a click does after its handlers: follow the link or submit the form it is in.</summary>
        internal static void DefaultClick(HTMLElementClass objElem)
        {
            for (HtmlNode n = objElem.Node; n != null && n.NodeType == HtmlNodeType.Element; n = n.ParentNode)
            {
                HTMLElementClass el = objElem.Doc.WrapElement(n);
                if (n.Name == "a" && n.Attributes["href"] != null)
                {
                    string strHref = HtmlEntity.DeEntitize(n.Attributes["href"].Value).Trim();
                    // A link to #name or to javascript: does nothing here, while IE scrolls to the
                    // anchor or runs the script.
                    if (strHref.StartsWith("#") || strHref.StartsWith("javascript:", StringComparison.OrdinalIgnoreCase)) return;
                    string strUrl = HTMLParse.Resolve(objElem.Doc.Url, strHref);
                    string strTarget = n.GetAttributeValue("target", "");
                    if (strTarget.Equals("_blank", StringComparison.OrdinalIgnoreCase) && objElem.Doc.Window.TopWin.Browser != null)
                        objElem.Doc.Window.TopWin.Browser.OpenNewWindow(strUrl);
                    else
                        TargetWindow(objElem.Doc.Window, strTarget).navigate(strUrl);
                    return;
                }
                // A reset button does nothing here, while IE resets the form's fields to their
                // initial values.
                if ((n.Name == "input" && (el.type == "submit" || el.type == "image")) || (n.Name == "button" && el.type == "submit"))
                {
                    HtmlNode f = el.FormNode;
                    if (f != null) Submit(objElem.Doc.WrapElement(f), el);
                    return;
                }
            }
        }

        private static HTMLWindowClass TargetWindow(HTMLWindowClass w, string strTarget)
        {
            switch (strTarget.ToLowerInvariant())
            {
                case "":
                case "_self":
                // _blank gives the same window here, so a form with target _blank loads in its own
                // window, while IE opens a new one.
                case "_blank":
                    return w;
                case "_parent":
                    return w.ParentWin ?? w;
                case "_top":
                    return w.TopWin;
            }
            // A target naming no frame gives the current window here, while IE opens a new window
            // with that name.
            HTMLWindowClass f = FindFrame(w.TopWin, strTarget);
            return f ?? w;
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

        /// <summary>Sends a form's fields (GET: in the query; POST: as the request body).</summary>
        internal static void Submit(HTMLElementClass objForm, HTMLElementClass objSubmitter)
        {
            Rectangle r = objForm.Rect;
            if (!Fire(objForm, HTMLEventObjClass.Mouse(objForm, "submit", 0, r.X, r.Y))) return;
            StringBuilder q = new StringBuilder();
            foreach (HtmlNode n in objForm.Node.Descendants().Where(x => x.Name == "input" || x.Name == "select" || x.Name == "textarea" || x.Name == "button"))
            {
                HTMLElementClass el = objForm.Doc.WrapElement(n);
                string strName = el.name;
                if (strName == "" || el.disabled) continue;
                string t = el.type;
                if ((t == "checkbox" || t == "radio") && !el.@checked) continue;
                if ((t == "submit" || t == "image" || t == "button" || t == "reset") && el != objSubmitter) continue;
                List<string> vals = new List<string>();
                // An image button sends name=value here, while IE sends the click point as name.x
                // and name.y.
                if (n.Name != "select") vals.Add(el.value);
                else
                {
                    vals.AddRange(el.Options.Where(o => o.selected).Select(o => o.value));
                    if (vals.Count == 0 && el.selectedIndex >= 0) vals.Add(el.value);
                }
                foreach (string v in vals)
                {
                    if (q.Length > 0) q.Append('&');
                    q.Append(Encode(strName)).Append('=').Append(Encode(v));
                }
            }
            string strAction = HtmlEntity.DeEntitize(objForm.Node.GetAttributeValue("action", ""));
            strAction = strAction == "" ? objForm.Doc.Url : HTMLParse.Resolve(objForm.Doc.Url, strAction);
            HTMLWindowClass w = TargetWindow(objForm.Doc.Window, objForm.Node.GetAttributeValue("target", ""));
            // The enctype attribute is ignored and the body is always URL-encoded, and a POST
            // aimed at a frame is sent as a GET, while IE honours multipart/form-data and posts
            // into frames.
            if (objForm.Node.GetAttributeValue("method", "get").Equals("post", StringComparison.OrdinalIgnoreCase) && w.ParentWin == null && w.Browser != null)
                w.Browser.Navigate2(strAction, null, null, Encoding.UTF8.GetBytes(q.ToString()), "Content-Type: application/x-www-form-urlencoded\r\n");
            else
            {
                int i = strAction.IndexOf('?');
                w.navigate((i >= 0 ? strAction.Substring(0, i) : strAction) + "?" + q);
            }
        }

        private static string Encode(string s)
        {
            return Uri.EscapeDataString(s ?? "").Replace("%20", "+");
        }
    }
}
