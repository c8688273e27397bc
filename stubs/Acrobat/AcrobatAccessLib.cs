// Stand-in for AcrobatAccessLib, Acrobat's accessibility document model (a host program's library).
// A plain stand-in: the tree of one open PDF (the document node, its pages, their text blocks and
// words, and their form fields) read from the real file by PdfPig, with each node's location on the
// screen as the host's page view shows it (see Acrobat.AcroAVDoc). Only the members the parts call.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using UglyToad.PdfPig;
using UglyToad.PdfPig.AcroForms;
using UglyToad.PdfPig.AcroForms.Fields;
using UglyToad.PdfPig.Content;
using UglyToad.PdfPig.Core;
using UglyToad.PdfPig.DocumentLayoutAnalysis.PageSegmenter;
using UglyToad.PdfPig.DocumentLayoutAnalysis.WordExtractor;

namespace AcrobatAccessLib
{
    public interface IPDDomDocument
    {
        int GetChildCount();
        IPDDomNode GetChild(int nChild);
        void GetDocInfo(out string fileName, out int numPages, out int firstVisiblePage, out int lastVisiblePage, out int docStatus, out string language);
        void GetTextSelection(out string text);
    }

    public interface IPDDomNode
    {
        /// <summary>The node type (Document 1, Page 2, Text 4, Word 5, fields 9..17).</summary>
        new int GetType();
        IPDDomNode GetParent();
        int GetChildCount();
        IPDDomNode GetChild(int nChild);
        /// <summary>Screen rectangle of the node in the page view.</summary>
        void GetLocation(out int left, out int top, out int width, out int height);
        string GetValue();
        string GetTextContent();
        IAccessible GetIAccessible();
        /// <summary>1 when other is this very node, else 0.</summary>
        int IsSame(PDDom other);
    }

    public interface PDDom : IPDDomNode { }

    public interface IAccessible : Accessibility.IAccessible { }

    /// <summary>
    /// What the host hands out for one of its page view windows, as Windows'
    /// AccessibleObjectFromWindow(hwnd, OBJID_NATIVEOM, IID_IDispatch) returns it: the document.
    /// </summary>
    public static class NativeOM
    {
        /// <summary>The document shown in the page view hwnd; Nothing for any other window.</summary>
        public static IPDDomDocument FromHwnd(IntPtr hwnd) => Acrobat.AcroApp.PageViewDocument(hwnd);
    }

    internal enum NodeType { Document = 1, Page = 2, Text = 4, Word = 5, PushButtonField = 9, TextEditField = 10, ListboxField = 12, ComboboxField = 13, CheckboxField = 14, RadioButtonField = 15, SignatureField = 16, OtherField = 17 }

    /// <summary>The document of one open AVDoc: its pages, what is focused and what is selected.</summary>
    internal sealed class PDDomDocument : IPDDomDocument
    {
        private readonly Acrobat.AcroAVDoc mobjAVDoc;
        private readonly PdfDocument mobjPdf;
        private readonly PDDomNode[] maryPages;
        private readonly PDDomNode mobjRoot;          // the document node, the pages' parent
        private AcroForm mobjForm;
        private int mintStatus = -1;
        internal readonly List<PDDomNode> Selection = new List<PDDomNode>();
        internal PDDomNode Focus;

        internal PDDomDocument(Acrobat.AcroAVDoc objAVDoc, PdfDocument objPdf)
        {
            mobjAVDoc = objAVDoc;
            mobjPdf = objPdf;
            maryPages = new PDDomNode[objPdf.NumberOfPages];
            mobjRoot = new PDDomNode(this, null, NodeType.Document, 0, default(PdfRectangle), "");
            if (!objPdf.TryGetForm(out mobjForm)) mobjForm = null;
        }

        internal Acrobat.AcroAVDoc AVDoc => mobjAVDoc;
        internal PdfDocument Pdf => mobjPdf;

        public int GetChildCount() { Check(); return maryPages.Length; }

        public IPDDomNode GetChild(int nChild)
        {
            Check();
            if (nChild < 0 || nChild >= maryPages.Length) throw new COMException("Invalid index", unchecked((int)0x80070057));
            if (maryPages[nChild] == null)
            {
                Page objPage = mobjPdf.GetPage(nChild + 1);
                maryPages[nChild] = new PDDomNode(this, mobjRoot, NodeType.Page, nChild, objPage.CropBox.Bounds, "", objPage);
            }
            return maryPages[nChild];
        }

        public void GetDocInfo(out string fileName, out int numPages, out int firstVisiblePage, out int lastVisiblePage, out int docStatus, out string language)
        {
            Check();
            fileName = mobjAVDoc.FilePath.Replace('\\', '/');
            numPages = maryPages.Length;
            mobjAVDoc.GetVisiblePages(out firstVisiblePage, out lastVisiblePage);
            if (mintStatus < 0)
            {
                if (mobjPdf.IsEncrypted) mintStatus = 1;                                                  // protected
                else if (Enumerable.Range(0, maryPages.Length).All(i => GetChild(i).GetChildCount() == 0)) mintStatus = 2;   // empty
                else mintStatus = 0;
            }
            docStatus = mintStatus;
            language = mobjPdf.Structure.Catalog.CatalogDictionary.TryGet(UglyToad.PdfPig.Tokens.NameToken.Lang, out UglyToad.PdfPig.Tokens.StringToken objLang) ? objLang.Data : "";
        }

        public void GetTextSelection(out string text)
        {
            Check();
            text = string.Join(" ", Selection.Select(n => n.GetTextContent()));
        }

        internal IEnumerable<AcroFieldBase> FieldsOfPage(int intPageNumber) =>
            mobjForm == null ? Enumerable.Empty<AcroFieldBase>() : mobjForm.GetFieldsForPage(intPageNumber);

        /// <summary>A closed document has left the host: its objects answer like disconnected COM objects.</summary>
        internal void Check()
        {
            if (mobjAVDoc.IsClosed) throw new COMException("The object invoked has disconnected from its clients.", unchecked((int)0x80010108));
        }
    }

    /// <summary>One node of the tree: a page, a text block, a word or a form field.</summary>
    internal sealed class PDDomNode : PDDom
    {
        private readonly PDDomDocument mobjDoc;
        private readonly PDDomNode mobjParent;
        private readonly NodeType menmType;
        private readonly int mintPage;
        private readonly PdfRectangle mrecBounds;    // in PDF points on its page (y up)
        private readonly string mstrText;
        private readonly string mstrValue;
        private Page mobjPage;                        // pages only, until their children are read
        private List<PDDomNode> mcolChildren;
        private NodeAccessible mobjAccessible;

        internal PDDomNode(PDDomDocument objDoc, PDDomNode objParent, NodeType enmType, int intPage, PdfRectangle recBounds, string strText, Page objPage = null, string strValue = null)
        {
            mobjDoc = objDoc; mobjParent = objParent; menmType = enmType; mintPage = intPage;
            mrecBounds = recBounds; mstrText = strText; mobjPage = objPage; mstrValue = strValue ?? strText;
        }

        internal PDDomDocument Document => mobjDoc;
        internal int PageIndex => mintPage;

        public new int GetType() { mobjDoc.Check(); return (int)menmType; }
        public IPDDomNode GetParent() { mobjDoc.Check(); return mobjParent; }
        public int GetChildCount() { mobjDoc.Check(); return Children.Count; }

        public IPDDomNode GetChild(int nChild)
        {
            mobjDoc.Check();
            if (nChild < 0 || nChild >= Children.Count) throw new COMException("Invalid index", unchecked((int)0x80070057));
            return Children[nChild];
        }

        public void GetLocation(out int left, out int top, out int width, out int height)
        {
            mobjDoc.Check();
            mobjDoc.AVDoc.PageToScreen(mintPage, mrecBounds, out left, out top, out width, out height);
        }

        public string GetValue() { mobjDoc.Check(); return menmType == NodeType.Page ? "" : mstrValue; }

        public string GetTextContent()
        {
            mobjDoc.Check();
            if (menmType == NodeType.Page) return string.Join("\r\n", Children.Where(n => n.menmType == NodeType.Text).Select(n => n.mstrText));
            return mstrText;
        }

        public IAccessible GetIAccessible()
        {
            mobjDoc.Check();
            return mobjAccessible ?? (mobjAccessible = new NodeAccessible(this));
        }

        public int IsSame(PDDom other) => ReferenceEquals(this, other) ? 1 : 0;

        internal PDDomNode ParentNode => mobjParent;
        internal NodeType Type => menmType;

        /// <summary>A page reads its text blocks (with their words) and form fields on first use.</summary>
        internal List<PDDomNode> Children
        {
            get
            {
                if (mcolChildren != null) return mcolChildren;
                mcolChildren = new List<PDDomNode>();
                if (menmType == NodeType.Document) mcolChildren.AddRange(Enumerable.Range(0, mobjDoc.GetChildCount()).Select(i => (PDDomNode)mobjDoc.GetChild(i)));
                if (menmType != NodeType.Page) return mcolChildren;
                var colWords = mobjPage.GetWords(NearestNeighbourWordExtractor.Instance).ToList();
                if (colWords.Count > 0)
                {
                    var colBlocks = DocstrumBoundingBoxes.Instance.GetBlocks(colWords)
                        .OrderByDescending(b => Math.Round(b.BoundingBox.Top)).ThenBy(b => b.BoundingBox.Left);
                    foreach (var objBlock in colBlocks)
                    {
                        string strBlockText = string.Join(" ", objBlock.TextLines.Select(l => string.Join(" ", l.Words.Select(w => w.Text))));
                        var objText = new PDDomNode(mobjDoc, this, NodeType.Text, mintPage, objBlock.BoundingBox, strBlockText);
                        objText.mcolChildren = objBlock.TextLines.SelectMany(l => l.Words)
                            .Select(w => new PDDomNode(mobjDoc, objText, NodeType.Word, mintPage, w.BoundingBox, w.Text)).ToList();
                        mcolChildren.Add(objText);
                    }
                }
                foreach (var objField in mobjDoc.FieldsOfPage(mintPage + 1))
                {
                    if (objField.Bounds == null) continue;
                    FieldNode(objField, out NodeType enmType, out string strText, out string strValue);
                    mcolChildren.Add(new PDDomNode(mobjDoc, this, enmType, mintPage, objField.Bounds.Value, strText, null, strValue));
                }
                mobjPage = null;
                return mcolChildren;
            }
        }

        private static void FieldNode(AcroFieldBase objField, out NodeType enmType, out string strText, out string strValue)
        {
            string strName = objField.Information?.PartialName ?? "";
            strText = strName; strValue = "";
            switch (objField)
            {
                case AcroTextField f: enmType = NodeType.TextEditField; strText = strValue = f.Value ?? ""; break;
                case AcroCheckboxField f: enmType = NodeType.CheckboxField; strText = f.IsChecked ? "Checked" : "Unchecked"; strValue = f.CurrentValue?.Data ?? ""; break;
                case AcroRadioButtonField f: enmType = NodeType.RadioButtonField; strText = f.IsSelected ? "Checked" : "Unchecked"; strValue = f.CurrentValue?.Data ?? ""; break;
                case AcroComboBoxField f: enmType = NodeType.ComboboxField; strText = strValue = string.Join(", ", f.SelectedOptions ?? new string[0]); break;
                case AcroListBoxField f: enmType = NodeType.ListboxField; strText = strValue = string.Join(", ", f.SelectedOptions ?? new string[0]); break;
                case AcroPushButtonField _: enmType = NodeType.PushButtonField; break;
                case AcroSignatureField _: enmType = NodeType.SignatureField; break;
                default: enmType = NodeType.OtherField; break;
            }
        }
    }

    /// <summary>The accessible object of a node: name, value, place, and focus/selection in its document.</summary>
    internal sealed class NodeAccessible : IAccessible
    {
        private const int SELFLAG_TAKEFOCUS = 1, SELFLAG_TAKESELECTION = 2, SELFLAG_EXTENDSELECTION = 4, SELFLAG_ADDSELECTION = 8, SELFLAG_REMOVESELECTION = 16;
        private const int STATE_SYSTEM_SELECTED = 2, STATE_SYSTEM_FOCUSED = 4, STATE_SYSTEM_CHECKED = 16, STATE_SYSTEM_FOCUSABLE = 0x100000, STATE_SYSTEM_SELECTABLE = 0x200000;
        private readonly PDDomNode mobjNode;

        internal NodeAccessible(PDDomNode objNode) { mobjNode = objNode; }

        private static void CheckSelf(object varChild)
        {
            if (varChild != null && Convert.ToInt32(varChild) != 0) throw new ArgumentException("Only CHILDID_SELF is known to a node.");
        }

        public void accSelect(int flagsSelect, object varChild)
        {
            CheckSelf(varChild);
            PDDomDocument objDoc = mobjNode.Document;
            objDoc.Check();
            if ((flagsSelect & SELFLAG_TAKEFOCUS) != 0)
            {
                objDoc.Focus = mobjNode;
                objDoc.AVDoc.ScrollToPage(mobjNode.PageIndex);
            }
            if ((flagsSelect & SELFLAG_TAKESELECTION) != 0) { objDoc.Selection.Clear(); objDoc.Selection.Add(mobjNode); }
            if ((flagsSelect & (SELFLAG_ADDSELECTION | SELFLAG_EXTENDSELECTION)) != 0 && !objDoc.Selection.Contains(mobjNode)) objDoc.Selection.Add(mobjNode);
            if ((flagsSelect & SELFLAG_REMOVESELECTION) != 0) objDoc.Selection.Remove(mobjNode);
        }

        public void accLocation(out int pxLeft, out int pyTop, out int pcxWidth, out int pcyHeight, object varChild)
        {
            CheckSelf(varChild);
            mobjNode.GetLocation(out pxLeft, out pyTop, out pcxWidth, out pcyHeight);
        }

        public object accParent => (object)mobjNode.ParentNode?.GetIAccessible();
        public int accChildCount => mobjNode.GetChildCount();
        public object get_accChild(object varChild) => mobjNode.GetChild(Convert.ToInt32(varChild) - 1).GetIAccessible();
        public string get_accName(object varChild) { CheckSelf(varChild); return mobjNode.GetTextContent(); }
        public void set_accName(object varChild, string pszName) => throw new NotSupportedException();
        public string get_accValue(object varChild) { CheckSelf(varChild); return mobjNode.GetValue(); }
        public void set_accValue(object varChild, string pszValue) => throw new NotSupportedException();
        public string get_accDescription(object varChild) => null;
        public string get_accHelp(object varChild) => null;
        public int get_accHelpTopic(out string pszHelpFile, object varChild) { pszHelpFile = null; return 0; }
        public string get_accKeyboardShortcut(object varChild) => null;
        public string get_accDefaultAction(object varChild) => null;
        public void accDoDefaultAction(object varChild) => throw new NotSupportedException();

        /// <summary>ROLE_SYSTEM_ values: page 0x26 (page tab), text 0x2F (paragraph), word 0x29 (static text), fields by kind.</summary>
        public object get_accRole(object varChild)
        {
            CheckSelf(varChild);
            switch (mobjNode.Type)
            {
                case NodeType.Page: return 0x26;
                case NodeType.Text: return 0x2F;
                case NodeType.Word: return 0x29;
                case NodeType.PushButtonField: return 0x2B;
                case NodeType.TextEditField: return 0x2A;
                case NodeType.CheckboxField: return 0x2C;
                case NodeType.RadioButtonField: return 0x2D;
                case NodeType.ComboboxField: return 0x2E;
                case NodeType.ListboxField: return 0x21;
                default: return 0x0A;
            }
        }

        public object get_accState(object varChild)
        {
            CheckSelf(varChild);
            PDDomDocument objDoc = mobjNode.Document;
            int intState = STATE_SYSTEM_FOCUSABLE | STATE_SYSTEM_SELECTABLE;
            if (objDoc.Focus == mobjNode) intState |= STATE_SYSTEM_FOCUSED;
            if (objDoc.Selection.Contains(mobjNode)) intState |= STATE_SYSTEM_SELECTED;
            if ((mobjNode.Type == NodeType.CheckboxField || mobjNode.Type == NodeType.RadioButtonField) && mobjNode.GetTextContent() == "Checked") intState |= STATE_SYSTEM_CHECKED;
            return intState;
        }

        public object accFocus => (object)mobjNode.Document.Focus?.GetIAccessible();
        public object accSelection => (object)mobjNode.Document.Selection.FirstOrDefault()?.GetIAccessible();
        public object accHitTest(int xLeft, int yTop) => throw new NotSupportedException();
        public object accNavigate(int navDir, object varStart) => throw new NotSupportedException();
    }
}
