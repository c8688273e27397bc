// Stand-in for Internet Explorer's mshtml element objects: one object per node of a parsed page,
// answering for every element interface (as one COM object answers QueryInterface for each).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Text;
using HtmlAgilityPack;

namespace mshtml
{
    public partial class HTMLElementClass : IHTMLElement, IHTMLElement2, IHTMLElement3, IHTMLElement4, IHTMLDOMNode, IHTMLDOMNode2,
        IHTMLSelectElement, IHTMLOptionElement, IHTMLOptionElement3, IHTMLTable, IHTMLTableRow, IHTMLTableCell
    {
        internal readonly HTMLDocumentClass Doc;
        internal readonly HtmlNode Node;
        internal readonly EventTargetData Events = new EventTargetData();
        private string mstrValue;          // form control value once set or typed (null = from the markup)
        private bool? mblnChecked;         // check box / radio state once set
        private bool? mblnSelected;        // option state once set
        private int mintScrollTop, mintScrollLeft;

        internal HTMLElementClass(HTMLDocumentClass objDoc, HtmlNode objNode)
        {
            Doc = objDoc;
            Node = objNode;
        }

        internal string Tag { get { return Node.Name; } }

        private void Live()
        {
            Doc.Live();
        }

        private string Attr(string strName, string strDefault = "")
        {
            HtmlAttribute a = Node.Attributes[strName];
            return a == null ? strDefault : HtmlEntity.DeEntitize(a.Value);
        }

        private void SetAttr(string strName, string strValue)
        {
            Node.SetAttributeValue(strName, HtmlEntity.Entitize(strValue ?? "", true, true));
        }

        internal HTMLElementClass Wrap(HtmlNode n)
        {
            return Doc.WrapElement(n);
        }

        private HTMLElementCollectionClass Collection(IEnumerable<HtmlNode> n)
        {
            return Doc.Collection(n);
        }

        #region IHTMLElement
        /// <summary>Sets an attribute; for the names of a property (value, checked, class...) the property too.</summary>
        public void setAttribute(string strAttributeName, object AttributeValue, int lFlags = 1)
        {
            Live();
            string n = (strAttributeName ?? "").ToLowerInvariant();
            string v = AttributeValue == null || AttributeValue is DBNull ? "" : Convert.ToString(AttributeValue);
            switch (n)
            {
                case "classname":
                case "class":
                    className = v;
                    return;
                case "value":
                    if (IsFormControl || Tag == "option") value = v;
                    else SetAttr("value", v);
                    return;
                case "checked":
                    if (AttributeValue is bool) @checked = (bool)AttributeValue;
                    else @checked = v != "" && !v.Equals("false", StringComparison.OrdinalIgnoreCase);
                    return;
                case "selected":
                    selected = AttributeValue is bool ? (bool)AttributeValue : v != "";
                    return;
                case "innertext":
                    innerText = v;
                    return;
                case "innerhtml":
                    innerHTML = v;
                    return;
                case "disabled":
                    disabled = AttributeValue is bool ? (bool)AttributeValue : v != "";
                    return;
            }
            SetAttr(n, v);
        }

        /// <summary>As IE: a property's value where the element has a property of that name (any
        /// case), else the attribute's text; DBNull (the null variant) when neither is there.</summary>
        public object getAttribute(string strAttributeName, int lFlags = 0)
        {
            Live();
            string n = (strAttributeName ?? "").ToLowerInvariant();
            switch (n)
            {
                case "class":
                case "classname": return className;
                case "id": return id;
                case "title": return title;
                case "tagname": return tagName;
                case "innertext": return innerText;
                case "innerhtml": return innerHTML;
                case "outerhtml": return outerHTML;
                case "sourceindex": return sourceIndex;
                case "value":
                    if (IsFormControl || Tag == "option") return value;
                    break;
                case "type":
                    if (IsFormControl) return type;
                    break;
                case "name":
                    if (IsFormControl || Tag == "a" || Tag == "img" || Tag == "form" || Tag == "frame" || Tag == "iframe" || Tag == "map" || Tag == "meta")
                        return name;
                    break;
                case "checked":
                    if (Tag == "input") return @checked;
                    break;
                case "selected":
                    if (Tag == "option") return selected;
                    break;
                case "defaultvalue":
                    if (Tag == "input" || Tag == "textarea") return Tag == "input" ? Attr("value") : HtmlEntity.DeEntitize(Node.InnerText);
                    break;
                case "selectedindex":
                    if (Tag == "select") return selectedIndex;
                    break;
                case "disabled":
                    return disabled;
                case "href":
                    if (Tag == "a" || Tag == "area" || Tag == "link" || Tag == "base")
                        return Node.Attributes["href"] == null ? "" : HTMLParse.Resolve(Doc.Url, Attr("href"));
                    break;
                case "src":
                    if (Tag == "img" || Tag == "frame" || Tag == "iframe" || Tag == "script" || (Tag == "input" && type == "image"))
                        return Node.Attributes["src"] == null ? "" : HTMLParse.Resolve(Doc.Url, Attr("src"));
                    break;
                case "alt":
                    if (Tag == "img" || Tag == "area" || Tag == "input") return Attr("alt");
                    break;
                case "cellindex":
                    if (IsCell) return cellIndex;
                    break;
                case "headers":
                    if (IsCell) return Attr("headers");
                    break;
                case "summary":
                    if (Tag == "table") return Attr("summary");
                    break;
                case "caption":
                    if (Tag == "table") return Wrap(Node.Element("caption"));
                    break;
                case "cols":
                    if (Tag == "table" || Tag == "textarea")
                    {
                        int c;
                        return int.TryParse(Attr("cols"), out c) ? c : (Tag == "textarea" ? 20 : 0);
                    }
                    break;
            }
            HtmlAttribute a = Node.Attributes[n];
            return a == null ? (object)DBNull.Value : HtmlEntity.DeEntitize(a.Value);
        }

        public string className { get { Live(); return Attr("class"); } set { Live(); SetAttr("class", value); Doc.Version++; } }
        public string id { get { Live(); return Attr("id"); } set { Live(); SetAttr("id", value); } }
        public string tagName { get { Live(); return Node.Name.ToUpperInvariant(); } }
        public IHTMLElement parentElement { get { Live(); return Wrap(Node.ParentNode); } }
        public IHTMLStyle style { get { Live(); return new HTMLStyleClass(this); } }
        public object onclick { get { return Events.Get("click"); } set { Live(); Events.Set("click", value); } }
        public object onkeydown { get { return Events.Get("keydown"); } set { Live(); Events.Set("keydown", value); } }
        public object onkeyup { get { return Events.Get("keyup"); } set { Live(); Events.Set("keyup", value); } }
        public object onkeypress { get { return Events.Get("keypress"); } set { Live(); Events.Set("keypress", value); } }
        public object onmouseover { get { return Events.Get("mouseover"); } set { Live(); Events.Set("mouseover", value); } }
        public object onmousemove { get { return Events.Get("mousemove"); } set { Live(); Events.Set("mousemove", value); } }
        public object onmousedown { get { return Events.Get("mousedown"); } set { Live(); Events.Set("mousedown", value); } }
        public object onmouseup { get { return Events.Get("mouseup"); } set { Live(); Events.Set("mouseup", value); } }
        public object onfocusin { get { return Events.Get("focusin"); } set { Live(); Events.Set("focusin", value); } }
        public object onfocusout { get { return Events.Get("focusout"); } set { Live(); Events.Set("focusout", value); } }
        public object document { get { Live(); return Doc; } }
        public object ownerDocument { get { Live(); return Doc; } }
        public string title { get { Live(); return Attr("title"); } set { Live(); SetAttr("title", value); } }

        /// <summary>Scrolls the page so that the element is in view (the page's layout does not
        /// scroll in this stand-in, so only its frame windows' owners are shown).</summary>
        public void scrollIntoView(object varargStart = null)
        {
            // The varargStart argument is ignored here and nothing is scrolled, so the only effect
            // is a repaint of the top window's browser when there is one. In IE, varargStart
            // decides whether the element's top or bottom edge is lined up with the window.
            Live();
            if (Doc.Window.TopWin.Browser != null) Doc.Window.TopWin.Browser.Repaint();
        }

        public bool contains(IHTMLElement pChild)
        {
            Live();
            HTMLElementClass c = pChild as HTMLElementClass;
            for (HtmlNode n = c == null ? null : c.Node; n != null; n = n.ParentNode)
                if (n == Node) return true;
            return false;
        }

        public int sourceIndex { get { Live(); return Doc.SourceIndexOf(Node); } }

        internal Rectangle Rect { get { return Doc.Layout.RectOf(Node); } }

        /// <summary>The nearest TD, TH, TABLE or BODY above the element (IE's offsetParent without positioning).</summary>
        public IHTMLElement offsetParent
        {
            get
            {
                Live();
                if (Tag == "body" || Tag == "html") return null;
                for (HtmlNode n = Node.ParentNode; n != null && n.NodeType == HtmlNodeType.Element; n = n.ParentNode)
                    if (n.Name == "td" || n.Name == "th" || n.Name == "table" || n.Name == "body") return Wrap(n);
                return null;
            }
        }

        private Point OffsetOrigin
        {
            get
            {
                HTMLElementClass p = (HTMLElementClass)offsetParent;
                if (p == null) return Point.Empty;
                Rectangle r = p.Rect;
                return new Point(r.X + p.clientLeft, r.Y + p.clientTop);
            }
        }

        public int offsetLeft { get { Live(); return Rect.X - OffsetOrigin.X; } }
        public int offsetTop { get { Live(); return Rect.Y - OffsetOrigin.Y; } }
        public int offsetWidth { get { Live(); return Rect.Width; } }
        public int offsetHeight { get { Live(); return Rect.Height; } }

        public string innerHTML
        {
            get { Live(); return Node.InnerHtml; }
            set { Live(); Node.InnerHtml = value ?? ""; Doc.Changed(); }
        }

        public string innerText
        {
            get { Live(); return HTMLText.Of(Node); }
            set
            {
                Live();
                Node.RemoveAllChildren();
                string[] lines = (value ?? "").Replace("\r\n", "\n").Split('\n');
                for (int i = 0; i < lines.Length; i++)
                {
                    if (i > 0) Node.AppendChild(Doc.Hap.CreateElement("br"));
                    if (lines[i] != "") Node.AppendChild(Doc.Hap.CreateTextNode(HtmlEntity.Entitize(lines[i])));
                }
                Doc.Changed();
            }
        }

        public string outerHTML
        {
            get { Live(); return Node.OuterHtml; }
            set
            {
                Live();
                HtmlNode p = Node.ParentNode;
                HtmlNode f = Doc.Hap.CreateElement("div");
                f.InnerHtml = value ?? "";
                foreach (HtmlNode c in f.ChildNodes.ToList())
                {
                    c.Remove();
                    p.InsertBefore(c, Node);
                }
                Node.Remove();
                Doc.Changed();
            }
        }

        public string outerText
        {
            get { return innerText; }
            set
            {
                Live();
                HtmlNode p = Node.ParentNode;
                p.InsertBefore(Doc.Hap.CreateTextNode(HtmlEntity.Entitize(value ?? "")), Node);
                Node.Remove();
                Doc.Changed();
            }
        }

        /// <summary>Fires onclick (bubbling) and then does what a click does: checks a box or radio,
        /// follows a link, submits a form.</summary>
        public void click()
        {
            Live();
            Rectangle r = Rect;
            HTMLEvents.UserClick(this, r.X + r.Width / 2, r.Y + r.Height / 2);
        }

        /// <summary>Elements that hold editable text (IE makes text ranges on these).</summary>
        public bool isTextEdit
        {
            get
            {
                Live();
                return Tag == "body" || Tag == "textarea" || Tag == "button"
                    || (Tag == "input" && new[] { "text", "password", "hidden", "search", "email", "url", "tel", "number", "submit", "reset", "button" }.Contains(type));
            }
        }

        public string language { get { Live(); return Attr("language"); } set { Live(); SetAttr("language", value); } }
        public string lang { get { Live(); return Attr("lang"); } set { Live(); SetAttr("lang", value); } }

        public object children { get { Live(); return Collection(Node.ChildNodes.Where(n => n.NodeType == HtmlNodeType.Element)); } }
        public object all { get { Live(); return Collection(Node.Descendants().Where(n => n.NodeType == HtmlNodeType.Element)); } }
        #endregion

        #region IHTMLElement2/3
        public IHTMLCurrentStyle currentStyle { get { Live(); return new HTMLCurrentStyleClass(this); } }

        /// <summary>Makes the element the document's active element, firing focusout/blur on the
        /// one before and focusin/focus on this one.</summary>
        public void focus()
        {
            Live();
            HTMLEvents.Focus(Doc, this);
            // As in IE, the page area of the element's browser then has the keyboard focus.
            if (Doc.Window.TopWin.Browser != null) Doc.Window.TopWin.Browser.FocusPage();
        }

        private int Border
        {
            get
            {
                if (!HTMLLayout.IsBlockBox(Node)) return 0;
                return HTMLLayout.BorderOf(Node);
            }
        }

        // IE reports no client area for inline elements.
        public int clientTop { get { Live(); return Border; } }
        public int clientLeft { get { Live(); return Border; } }
        public int clientWidth { get { Live(); return HTMLLayout.IsBlockBox(Node) ? Math.Max(0, Rect.Width - 2 * Border) : 0; } }
        public int clientHeight { get { Live(); return HTMLLayout.IsBlockBox(Node) ? Math.Max(0, Rect.Height - 2 * Border) : 0; } }

        public IHTMLElementCollection getElementsByTagName(string v)
        {
            Live();
            string t = (v ?? "").ToLowerInvariant();
            return Collection(Node.Descendants().Where(n => n.NodeType == HtmlNodeType.Element && (t == "*" || n.Name == t)));
        }

        /// <summary>
        /// The stored offset is only clamped at zero and moves nothing on screen. IE clamps
        /// scrollTop and scrollLeft to the range the content can really scroll, so an element with
        /// no overflow keeps reading 0 after any assignment; here it reads back whatever
        /// non-negative number was set.
        /// </summary>
        public int scrollTop { get { Live(); return mintScrollTop; } set { Live(); mintScrollTop = Math.Max(0, value); } }
        public int scrollLeft { get { Live(); return mintScrollLeft; } set { Live(); mintScrollLeft = Math.Max(0, value); } }

        public bool disabled
        {
            get { Live(); return Node.Attributes["disabled"] != null; }
            set
            {
                Live();
                if (value) Node.SetAttributeValue("disabled", "disabled");
                else Node.Attributes.Remove("disabled");
            }
        }

        /// <summary>Disabled itself or inside a disabled FIELDSET/SELECT/OPTGROUP.</summary>
        public bool isDisabled
        {
            get
            {
                Live();
                for (HtmlNode n = Node; n != null && n.NodeType == HtmlNodeType.Element; n = n.ParentNode)
                    if (n.Attributes["disabled"] != null && (n == Node || n.Name == "fieldset" || n.Name == "select" || n.Name == "optgroup")) return true;
                return false;
            }
        }

        /// <summary>Fires the named event ("onclick" or "click") at the element, without the
        /// default action; pvarEventObject may be an event object to copy from.</summary>
        public bool FireEvent(string bstrEventName, object pvarEventObject = null)
        {
            Live();
            string t = (bstrEventName ?? "").ToLowerInvariant();
            if (t.StartsWith("on")) t = t.Substring(2);
            Rectangle r = Rect;
            HTMLEventObjClass e = HTMLEventObjClass.Mouse(this, t, 0, r.X + r.Width / 2, r.Y + r.Height / 2);
            HTMLEventObjClass src = pvarEventObject as HTMLEventObjClass;
            if (src != null) e.CopyFrom(src);
            return HTMLEvents.Fire(this, e);
        }
        #endregion

        #region IHTMLDOMNode
        public int nodeType { get { Live(); return 1; } }
        public IHTMLDOMNode parentNode { get { Live(); return (IHTMLDOMNode)Doc.Wrap(Node.ParentNode); } }
        public bool hasChildNodes() { Live(); return Node.HasChildNodes; }
        public IHTMLDOMNode firstChild { get { Live(); return (IHTMLDOMNode)Doc.Wrap(Node.FirstChild); } }
        public IHTMLDOMNode previousSibling { get { Live(); return (IHTMLDOMNode)Doc.Wrap(Node.PreviousSibling); } }
        public IHTMLDOMNode nextSibling { get { Live(); return (IHTMLDOMNode)Doc.Wrap(Node.NextSibling); } }
        #endregion

        #region Form controls (input, select, option, textarea, button)
        internal bool IsFormControl { get { return Tag == "input" || Tag == "select" || Tag == "textarea" || Tag == "button"; } }

        public string name { get { Live(); return Attr("name"); } set { Live(); SetAttr("name", value); } }

        public string type
        {
            get
            {
                Live();
                switch (Tag)
                {
                    case "select": return Node.Attributes["multiple"] != null ? "select-multiple" : "select-one";
                    case "textarea": return "textarea";
                    case "button": return Attr("type", "submit").ToLowerInvariant();
                    case "input": return Attr("type", "text").ToLowerInvariant();
                }
                return Attr("type");
            }
            set { Live(); SetAttr("type", value); Doc.Version++; }
        }

        /// <summary>The control's current value: typed or set text, the selected option's value,
        /// an option's value (its text when it has none).</summary>
        public string value
        {
            get
            {
                Live();
                switch (Tag)
                {
                    case "select":
                        HTMLElementClass o = SelectedOption;
                        return o == null ? "" : o.value;
                    case "option":
                        return Node.Attributes["value"] != null ? Attr("value") : text;
                    case "textarea":
                        return mstrValue ?? HtmlEntity.DeEntitize(Node.InnerText);
                    case "input":
                        if (mstrValue != null) return mstrValue;
                        return Node.Attributes["value"] != null ? Attr("value") : (type == "checkbox" || type == "radio" ? "on" : "");
                }
                return mstrValue ?? Attr("value");
            }
            set
            {
                Live();
                if (Tag == "select")
                {
                    List<HTMLElementClass> os = Options;
                    selectedIndex = os.FindIndex(o => o.value == value);
                }
                else if (Tag == "option") SetAttr("value", value);
                else mstrValue = value ?? "";
                Doc.Version++;
            }
        }

        public bool @checked
        {
            get { Live(); return mblnChecked ?? Node.Attributes["checked"] != null; }
            set
            {
                Live();
                mblnChecked = value;
                if (value && Tag == "input" && type == "radio" && name != "")
                {
                    HtmlNode f = FormNode ?? Doc.HtmlNode;
                    foreach (HtmlNode n in f.Descendants("input"))
                        if (n != Node && string.Equals(n.GetAttributeValue("type", ""), "radio", StringComparison.OrdinalIgnoreCase)
                            && n.GetAttributeValue("name", "") == Node.GetAttributeValue("name", ""))
                            Wrap(n).mblnChecked = false;
                }
                Doc.Version++;
            }
        }

        public bool readOnly
        {
            get { Live(); return Node.Attributes["readonly"] != null; }
            set
            {
                Live();
                if (value) Node.SetAttributeValue("readonly", "readonly");
                else Node.Attributes.Remove("readonly");
            }
        }

        internal HtmlNode FormNode
        {
            get
            {
                for (HtmlNode n = Node.ParentNode; n != null; n = n.ParentNode)
                    if (n.Name == "form") return n;
                return null;
            }
        }

        internal List<HTMLElementClass> Options
        {
            get
            {
                HtmlNode s = Tag == "select" ? Node : Node.Ancestors("select").FirstOrDefault();
                return s == null ? new List<HTMLElementClass>() : s.Descendants("option").Select(n => Wrap(n)).ToList();
            }
        }

        private HTMLElementClass SelectedOption
        {
            get
            {
                int i = selectedIndex;
                List<HTMLElementClass> os = Options;
                return i >= 0 && i < os.Count ? os[i] : null;
            }
        }

        public object options { get { Live(); return new HTMLElementCollectionClass(Options.Cast<object>().ToList()); } }

        /// <summary>The first selected option; a drop-down list without one shows its first option.</summary>
        public int selectedIndex
        {
            get
            {
                Live();
                List<HTMLElementClass> os = Options;
                int i = os.FindIndex(o => o.selected);
                if (i < 0 && os.Count > 0 && Node.Attributes["multiple"] == null && Node.GetAttributeValue("size", 1) <= 1) i = 0;
                return i;
            }
            set
            {
                Live();
                List<HTMLElementClass> os = Options;
                for (int i = 0; i < os.Count; i++) os[i].mblnSelected = i == value;
                Doc.Version++;
            }
        }

        public int length
        {
            get { Live(); return Tag == "select" ? Options.Count : (Tag == "form" ? FormElements.Count : 0); }
            set
            {
                Live();
                List<HTMLElementClass> os = Options;
                for (int i = os.Count - 1; i >= Math.Max(0, value); i--) os[i].Node.Remove();
                for (int i = os.Count; i < value; i++) Node.AppendChild(Doc.Hap.CreateElement("option"));
                Doc.Changed();
            }
        }

        private List<HtmlNode> FormElements
        {
            get { return Node.Descendants().Where(n => n.Name == "input" || n.Name == "select" || n.Name == "textarea" || n.Name == "button").ToList(); }
        }

        /// <summary>A select's option (by position or name) or a form's control.</summary>
        public object item(object name = null, object index = null)
        {
            Live();
            List<object> l = Tag == "form" ? FormElements.Select(n => (object)Wrap(n)).ToList() : Options.Cast<object>().ToList();
            return new HTMLElementCollectionClass(l).item(name, index);
        }

        public IEnumerator GetEnumerator()
        {
            Live();
            return Tag == "form" ? FormElements.Select(n => Wrap(n)).GetEnumerator() : Options.GetEnumerator();
        }

        public bool selected
        {
            get { Live(); return mblnSelected ?? Node.Attributes["selected"] != null; }
            set
            {
                Live();
                HtmlNode s = Node.Ancestors("select").FirstOrDefault();
                if (value && s != null && s.Attributes["multiple"] == null)
                    foreach (HTMLElementClass o in Options) o.mblnSelected = false;
                mblnSelected = value;
                Doc.Version++;
            }
        }

        public int index { get { Live(); return Options.IndexOf(this); } }

        public string text
        {
            get { Live(); return HTMLParse.Collapse(HtmlEntity.DeEntitize(Node.InnerText)).Trim(); }
            set { innerText = value; }
        }

        public string label { get { Live(); return Node.Attributes["label"] != null ? Attr("label") : text; } set { Live(); SetAttr("label", value); } }
        #endregion

        #region Tables
        internal bool IsCell { get { return Tag == "td" || Tag == "th"; } }

        /// <summary>The table's own rows (head, bodies, foot), not those of tables inside it.</summary>
        public IHTMLElementCollection rows
        {
            get
            {
                Live();
                // Only TR nodes inside a THEAD, TBODY or TFOOT that sits directly under the TABLE
                // node are listed, so a TR placed straight under the TABLE node is left out. IE's
                // parser always puts such rows into an implied TBODY, so IE does list them.
                IEnumerable<HtmlNode> r = Tag == "table"
                    ? Node.ChildNodes.Where(n => n.Name == "thead").Concat(Node.ChildNodes.Where(n => n.Name == "tbody")).Concat(Node.ChildNodes.Where(n => n.Name == "tfoot"))
                          .SelectMany(s => s.ChildNodes.Where(n => n.Name == "tr"))
                    : Node.ChildNodes.Where(n => n.Name == "tr");
                return Collection(r);
            }
        }

        public IHTMLElementCollection cells
        {
            get
            {
                Live();
                if (Tag == "table") return Collection(rows.Cast<HTMLElementClass>().SelectMany(r => r.Node.ChildNodes.Where(n => n.Name == "td" || n.Name == "th")));
                return Collection(Node.ChildNodes.Where(n => n.Name == "td" || n.Name == "th"));
            }
        }

        public object bgColor { get { Live(); return Attr("bgcolor"); } set { Live(); SetAttr("bgcolor", Convert.ToString(value)); Repaint(); } }
        public object borderColor { get { Live(); return Attr("bordercolor"); } set { Live(); SetAttr("bordercolor", Convert.ToString(value)); Repaint(); } }

        private void Repaint()
        {
            if (Doc.Window.TopWin.Browser != null) Doc.Window.TopWin.Browser.Repaint();
        }

        public int cellIndex
        {
            get
            {
                Live();
                return Node.ParentNode == null ? -1 : Node.ParentNode.ChildNodes.Where(n => n.Name == "td" || n.Name == "th").ToList().IndexOf(Node);
            }
        }
        #endregion

        public override string ToString()
        {
            return Tag == "a" ? Convert.ToString(getAttribute("href")) : "[object]";
        }
    }

    /// <summary>A text node of a page.</summary>
    public class HTMLDOMTextNodeClass : IHTMLDOMNode, IHTMLDOMNode2, IHTMLDOMTextNode
    {
        internal readonly HTMLDocumentClass Doc;
        internal readonly HtmlNode Node;

        internal HTMLDOMTextNodeClass(HTMLDocumentClass objDoc, HtmlNode objNode)
        {
            Doc = objDoc;
            Node = objNode;
        }

        public int nodeType { get { Doc.Live(); return 3; } }
        public IHTMLDOMNode parentNode { get { Doc.Live(); return (IHTMLDOMNode)Doc.Wrap(Node.ParentNode); } }
        public bool hasChildNodes() { Doc.Live(); return false; }
        public IHTMLDOMNode firstChild { get { Doc.Live(); return null; } }
        public IHTMLDOMNode previousSibling { get { Doc.Live(); return (IHTMLDOMNode)Doc.Wrap(Node.PreviousSibling); } }
        public IHTMLDOMNode nextSibling { get { Doc.Live(); return (IHTMLDOMNode)Doc.Wrap(Node.NextSibling); } }
        public object ownerDocument { get { Doc.Live(); return Doc; } }

        public string data
        {
            get { Doc.Live(); return HtmlEntity.DeEntitize(Node.InnerText); }
            set { Doc.Live(); ((HtmlTextNode)Node).Text = HtmlEntity.Entitize(value ?? ""); Doc.Changed(); }
        }

        public int length { get { return data.Length; } }
    }

    /// <summary>An element's inline style (its style attribute).</summary>
    public class HTMLStyleClass : IHTMLStyle
    {
        private readonly HTMLElementClass mobjElem;

        internal HTMLStyleClass(HTMLElementClass objElem)
        {
            mobjElem = objElem;
        }

        internal static Dictionary<string, string> Parse(HtmlNode n)
        {
            Dictionary<string, string> d = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            foreach (string p in HtmlEntity.DeEntitize(n.GetAttributeValue("style", "")).Split(';'))
            {
                int i = p.IndexOf(':');
                if (i > 0) d[p.Substring(0, i).Trim()] = p.Substring(i + 1).Trim();
            }
            return d;
        }

        private string Get(string strName)
        {
            mobjElem.Doc.Live();
            string v;
            return Parse(mobjElem.Node).TryGetValue(strName, out v) ? v : "";
        }

        private void Set(string strName, object objValue)
        {
            mobjElem.Doc.Live();
            Dictionary<string, string> d = Parse(mobjElem.Node);
            string v = objValue == null ? "" : Convert.ToString(objValue);
            if (v == "") d.Remove(strName);
            else d[strName] = v;
            string s = string.Join("; ", d.Select(kv => kv.Key + ": " + kv.Value));
            if (s == "") mobjElem.Node.Attributes.Remove("style");
            else mobjElem.Node.SetAttributeValue("style", s);
            mobjElem.Doc.Version++;
            if (mobjElem.Doc.Window.TopWin.Browser != null) mobjElem.Doc.Window.TopWin.Browser.Repaint();
        }

        public string display { get { return Get("display"); } set { Set("display", value); } }
        public string visibility { get { return Get("visibility"); } set { Set("visibility", value); } }
        public object backgroundColor { get { return Get("background-color"); } set { Set("background-color", value); } }
        public object color { get { return Get("color"); } set { Set("color", value); } }
        public object borderColor { get { return Get("border-color"); } set { Set("border-color", value); } }
        public string backgroundImage { get { return Get("background-image"); } set { Set("background-image", value); } }
    }

    /// <summary>An element's computed style (only what the layout knows: display and visibility).</summary>
    public class HTMLCurrentStyleClass : IHTMLCurrentStyle
    {
        private readonly HTMLElementClass mobjElem;

        internal HTMLCurrentStyleClass(HTMLElementClass objElem)
        {
            mobjElem = objElem;
        }

        /// <summary>
        /// The display value comes from this layout code, not from a full cascade of style sheets.
        /// What it returns for rules that IE would read from a style sheet depends on
        /// HTMLLayout.DisplayOf.
        /// </summary>
        public string display { get { mobjElem.Doc.Live(); return HTMLLayout.DisplayOf(mobjElem.Node); } }

        public string visibility
        {
            get
            {
                mobjElem.Doc.Live();
                string v;
                // Only the element's own inline style attribute is read. Style sheets and the
                // value inherited from ancestors are not looked at, so an element inside a hidden
                // parent still gives "inherit", whereas IE computes visibility from every rule
                // that applies to the element.
                return HTMLStyleClass.Parse(mobjElem.Node).TryGetValue("visibility", out v) ? v.ToLowerInvariant() : "inherit";
            }
        }
    }

    /// <summary>An element's text as IE's innerText gives it: blocks on lines of their own,
    /// table cells separated by tabs, no script or style text.</summary>
    internal static class HTMLText
    {
        internal static string Of(HtmlNode n)
        {
            StringBuilder sb = new StringBuilder();
            Walk(n, sb);
            string s = System.Text.RegularExpressions.Regex.Replace(sb.ToString(), @" *\n *", "\n");
            return s.Trim(' ', '\n', '\t').Replace("\n", "\r\n");
        }

        private static void NewLine(StringBuilder sb)
        {
            if (sb.Length > 0 && sb[sb.Length - 1] != '\n') sb.Append('\n');
        }

        private static void Walk(HtmlNode n, StringBuilder sb)
        {
            if (n.NodeType == HtmlNodeType.Text)
            {
                string t = n.ParentNode != null && n.ParentNode.Name == "pre"
                    ? HtmlEntity.DeEntitize(n.InnerText).Replace("\r\n", "\n")
                    : HTMLParse.Collapse(HtmlEntity.DeEntitize(n.InnerText));
                if (sb.Length == 0 || sb[sb.Length - 1] == '\n' || sb[sb.Length - 1] == ' ' || sb[sb.Length - 1] == '\t') t = t.TrimStart(' ');
                sb.Append(t);
                return;
            }
            if (n.NodeType != HtmlNodeType.Element) return;
            switch (n.Name)
            {
                case "script":
                case "style":
                case "head":
                case "title":
                case "input":
                    return;
                case "br":
                    sb.Append('\n');
                    return;
                case "td":
                case "th":
                    if (n.PreviousSibling != null) sb.Append('\t');
                    break;
            }
            bool blnBlock = HTMLLayout.IsBlockTag(n.Name) && n.Name != "td" && n.Name != "th";
            if (blnBlock) NewLine(sb);
            foreach (HtmlNode c in n.ChildNodes) Walk(c, sb);
            if (blnBlock) NewLine(sb);
        }
    }
}
