// Stand-in for mshtml's HTMLBody (the BODY element's coclass interface): the element members
// plus the body's margin attributes, which FTBrowser's CHTMLDoc traces.
namespace mshtml
{
    public interface HTMLBody : IHTMLElement, IHTMLElement2
    {
        object leftMargin { get; set; }
        object rightMargin { get; set; }
        object topMargin { get; set; }
        object bottomMargin { get; set; }
    }

    public partial class HTMLElementClass : HTMLBody
    {
        // As IE: the attribute's value, "" when the page sets none.
        public object leftMargin { get { Live(); return Attr("leftmargin"); } set { Live(); SetAttr("leftmargin", System.Convert.ToString(value)); } }
        public object rightMargin { get { Live(); return Attr("rightmargin"); } set { Live(); SetAttr("rightmargin", System.Convert.ToString(value)); } }
        public object topMargin { get { Live(); return Attr("topmargin"); } set { Live(); SetAttr("topmargin", System.Convert.ToString(value)); } }
        public object bottomMargin { get { Live(); return Attr("bottommargin"); } set { Live(); SetAttr("bottommargin", System.Convert.ToString(value)); } }
    }
}
