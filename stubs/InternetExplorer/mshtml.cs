// Stand-in for Internet Explorer's mshtml type library (the host program's document model).
// Only the interfaces and members the parts call. As with the COM objects, one object answers
// for several interfaces: HTMLElementClass implements every element interface, HTMLDocumentClass
// every document interface, HTMLWindowClass every window interface (see HTMLDom*.cs). Their
// members are public on the classes as well, so Visual Basic late binding finds them.
using System.Collections;

namespace mshtml
{
    /// <summary>
    /// Declares bodiless interfaces for elements, DOM nodes, collections, styles, tables, event
    /// objects, screens, windows and documents; FramesCollection and HTMLDocument add no members of
    /// their own and only combine others, so every behaviour comes from whatever class implements
    /// them.
    /// </summary>
    public interface IHTMLElement
    {
        void setAttribute(string strAttributeName, object AttributeValue, int lFlags = 1);
        object getAttribute(string strAttributeName, int lFlags = 0);
        string className { get; set; }
        string id { get; set; }
        string tagName { get; }
        IHTMLElement parentElement { get; }
        IHTMLStyle style { get; }
        object onclick { get; set; }
        object onkeydown { get; set; }
        object onkeyup { get; set; }
        object onkeypress { get; set; }
        object onmouseover { get; set; }
        object onmousemove { get; set; }
        object onmousedown { get; set; }
        object onmouseup { get; set; }
        object document { get; }
        string title { get; set; }
        void scrollIntoView(object varargStart = null);
        bool contains(IHTMLElement pChild);
        int sourceIndex { get; }
        int offsetLeft { get; }
        int offsetTop { get; }
        int offsetWidth { get; }
        int offsetHeight { get; }
        IHTMLElement offsetParent { get; }
        string innerHTML { get; set; }
        string innerText { get; set; }
        string outerHTML { get; set; }
        string outerText { get; set; }
        void click();
        object children { get; }
        object all { get; }
        bool isTextEdit { get; }
        string language { get; set; }
        string lang { get; set; }
    }

    public interface IHTMLElement2
    {
        IHTMLCurrentStyle currentStyle { get; }
        void focus();
        int clientHeight { get; }
        int clientWidth { get; }
        int clientTop { get; }
        int clientLeft { get; }
        IHTMLElementCollection getElementsByTagName(string v);
        int scrollTop { get; set; }
        int scrollLeft { get; set; }
    }

    public interface IHTMLElement3
    {
        bool isDisabled { get; }
        bool disabled { get; set; }
        bool FireEvent(string bstrEventName, object pvarEventObject = null);
    }

    public interface IHTMLElement4
    {
        object onfocusin { get; set; }
        object onfocusout { get; set; }
    }

    public interface IHTMLDOMNode
    {
        int nodeType { get; }
        IHTMLDOMNode parentNode { get; }
        bool hasChildNodes();
        IHTMLDOMNode firstChild { get; }
        IHTMLDOMNode previousSibling { get; }
        IHTMLDOMNode nextSibling { get; }
    }

    public interface IHTMLDOMNode2
    {
        object ownerDocument { get; }
    }

    public interface IHTMLDOMTextNode
    {
        string data { get; set; }
        int length { get; }
    }

    public interface IHTMLElementCollection : IEnumerable
    {
        int length { get; }
        object item(object name = null, object index = null);
        object tags(object tagName);
    }

    public interface IHTMLStyle
    {
        string display { get; set; }
        string visibility { get; set; }
        object backgroundColor { get; set; }
        object color { get; set; }
        object borderColor { get; set; }
        string backgroundImage { get; set; }
    }

    public interface IHTMLCurrentStyle
    {
        string display { get; }
        string visibility { get; }
    }

    public interface IHTMLSelectElement : IEnumerable
    {
        string name { get; set; }
        object options { get; }
        int selectedIndex { get; set; }
        string type { get; }
        string value { get; set; }
        int length { get; set; }
        object item(object name = null, object index = null);
    }

    public interface IHTMLOptionElement
    {
        bool selected { get; set; }
        string value { get; set; }
        string text { get; set; }
    }

    public interface IHTMLOptionElement3
    {
        string label { get; set; }
    }

    public interface IHTMLTable
    {
        IHTMLElementCollection rows { get; }
        int sourceIndex { get; }
        int offsetLeft { get; }
        int offsetTop { get; }
    }

    public interface IHTMLTableRow
    {
        IHTMLElementCollection cells { get; }
    }

    public interface IHTMLTableCell
    {
        int cellIndex { get; }
        object bgColor { get; set; }
        object borderColor { get; set; }
    }

    public interface IHTMLEventObj
    {
        IHTMLElement srcElement { get; }
        bool altKey { get; }
        bool ctrlKey { get; }
        bool shiftKey { get; }
        object returnValue { get; set; }
        bool cancelBubble { get; set; }
        IHTMLElement fromElement { get; }
        int keyCode { get; set; }
        int button { get; }
        string type { get; }
        int x { get; }
        int y { get; }
        int clientX { get; }
        int clientY { get; }
        int offsetX { get; }
        int offsetY { get; }
        int screenX { get; }
        int screenY { get; }
    }

    public interface IHTMLScreen
    {
        int width { get; }
        int height { get; }
    }

    public interface IHTMLScreen2
    {
        int logicalXDPI { get; }
        int deviceXDPI { get; }
    }

    public interface IHTMLFramesCollection2
    {
        object item(object pvarIndex);
        int length { get; }
    }

    /// <summary>A window's frames: one window object per FRAME or IFRAME of its document.</summary>
    public interface FramesCollection : IHTMLFramesCollection2, IEnumerable
    {
    }

    public interface IHTMLWindow2 : IHTMLFramesCollection2
    {
        FramesCollection frames { get; }
        string name { get; set; }
        IHTMLWindow2 parent { get; }
        IHTMLWindow2 top { get; }
        void navigate(string url);
        IHTMLDocument2 document { get; }
        IHTMLEventObj @event { get; }
        IHTMLScreen screen { get; }
    }

    public interface IHTMLWindow3
    {
        int screenLeft { get; }
        int screenTop { get; }
    }

    public interface IHTMLWindow4
    {
        IHTMLElement frameElement { get; }
    }

    /// <summary>
    /// Empty in this stub, while the real IHTMLDocument carries the Script property, so that
    /// property cannot be reached through this interface here.
    /// </summary>
    public interface IHTMLDocument
    {
    }

    public interface IHTMLDocument2 : IHTMLDocument
    {
        IHTMLElementCollection all { get; }
        IHTMLElement body { get; }
        string title { get; set; }
        FramesCollection frames { get; }
        string url { get; set; }
        string domain { get; }
        string nameProp { get; }
        object onclick { get; set; }
        object onkeydown { get; set; }
        object onkeyup { get; set; }
        object onkeypress { get; set; }
        object onmouseup { get; set; }
        object onmousedown { get; set; }
        object onmousemove { get; set; }
        object onmouseover { get; set; }
        IHTMLWindow2 parentWindow { get; }
    }

    public interface IHTMLDocument3
    {
        IHTMLElement documentElement { get; }
        IHTMLElementCollection getElementsByName(string v);
        IHTMLElementCollection getElementsByTagName(string v);
    }

    public interface IHTMLDocument4
    {
        bool hasFocus();
    }

    public interface IHTMLDocument5
    {
        object onfocusin { get; set; }
        object onfocusout { get; set; }
    }

    /// <summary>The document object as a whole: all of its interfaces in one (the coclass interface).</summary>
    public interface HTMLDocument : IHTMLDocument2, IHTMLDocument3, IHTMLDocument4, IHTMLDocument5, IHTMLDOMNode, IHTMLDOMNode2
    {
    }
}
