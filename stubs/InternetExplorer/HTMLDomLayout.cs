// Stand-in for Internet Explorer's page layout: a plain, deterministic one (blocks stacked, inline
// content in lines, tables in a grid, frames splitting their frameset) that gives every element
// the box its offset*/client* properties and events report. Not a renderer.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using HtmlAgilityPack;

namespace mshtml
{
    internal sealed class HTMLLayout
    {
        internal const int CharWidth = 7;
        internal const int LineHeight = 18;
        private const int Huge = 1 << 20;

        internal readonly int Version;
        internal readonly Size View;
        private readonly HTMLDocumentClass mobjDoc;
        private readonly Dictionary<HtmlNode, Rectangle> mobjRects = new Dictionary<HtmlNode, Rectangle>();
        internal readonly List<KeyValuePair<Rectangle, HtmlNode>> TextRuns = new List<KeyValuePair<Rectangle, HtmlNode>>();
        internal readonly List<string> TextRunText = new List<string>();
        private int mintMeasuring;

        private static readonly HashSet<string> BlockTags = new HashSet<string> {
            "html", "body", "div", "p", "h1", "h2", "h3", "h4", "h5", "h6", "ul", "ol", "li", "dl", "dt", "dd",
            "table", "tr", "td", "th", "thead", "tbody", "tfoot", "caption", "form", "fieldset", "legend",
            "blockquote", "pre", "address", "center", "hr", "frameset", "frame", "noframes", "section", "article",
            "header", "footer", "nav", "aside", "main", "figure", "figcaption", "menu", "dir" };

        private static readonly HashSet<string> Hidden = new HashSet<string> {
            "head", "script", "style", "title", "meta", "link", "base", "noscript", "area", "map", "option", "optgroup", "col", "colgroup" };

        private static readonly HashSet<string> Replaced = new HashSet<string> { "img", "input", "select", "textarea", "button", "iframe" };

        internal HTMLLayout(HTMLDocumentClass objDoc, Size objView)
        {
            mobjDoc = objDoc;
            Version = objDoc.Version;
            View = objView;
            HtmlNode html = objDoc.HtmlNode;
            HtmlNode body = objDoc.BodyNode;
            if (html == null || body == null) return;
            int w = Math.Max(View.Width, 0), h = Math.Max(View.Height, 0);
            Zero(html, 0, 0);
            if (body.Name == "frameset")
            {
                Frameset(body, new Rectangle(0, 0, w, h));
                mobjRects[html] = new Rectangle(0, 0, w, h);
                return;
            }
            Size s = Flow(body, 8, 8, Math.Max(w - 16, CharWidth));
            int bh = Math.Max(s.Height + 16, h);
            mobjRects[body] = new Rectangle(0, 0, w, bh);
            mobjRects[html] = new Rectangle(0, 0, w, bh);
        }

        internal Rectangle RectOf(HtmlNode n)
        {
            Rectangle r;
            return mobjRects.TryGetValue(n, out r) ? r : Rectangle.Empty;
        }

        /// <summary>The deepest shown element whose box holds the point.</summary>
        internal HtmlNode ElementAt(int x, int y)
        {
            HtmlNode hit = null;
            foreach (HtmlNode n in mobjDoc.AllNodes())
            {
                Rectangle r = RectOf(n);
                if (r.Width > 0 && r.Height > 0 && r.Contains(x, y) && (hit == null || IsAncestor(hit, n) || !IsAncestor(n, hit))) hit = n;
            }
            return hit;
        }

        private static bool IsAncestor(HtmlNode a, HtmlNode n)
        {
            for (HtmlNode p = n.ParentNode; p != null; p = p.ParentNode)
                if (p == a) return true;
            return false;
        }

        #region Styles
        internal static bool IsBlockTag(string strTag)
        {
            return BlockTags.Contains(strTag);
        }

        internal static string DisplayOf(HtmlNode n)
        {
            string v;
            if (HTMLStyleClass.Parse(n).TryGetValue("display", out v) && v != "") return v.ToLowerInvariant();
            if (Hidden.Contains(n.Name)) return "none";
            switch (n.Name)
            {
                case "input": return string.Equals(n.GetAttributeValue("type", ""), "hidden", StringComparison.OrdinalIgnoreCase) ? "none" : "inline-block";
                case "table": return "table";
                case "tr": return "table-row";
                case "td":
                case "th": return "table-cell";
                case "thead": return "table-header-group";
                case "tbody": return "table-row-group";
                case "tfoot": return "table-footer-group";
                case "caption": return "table-caption";
                case "li": return "list-item";
            }
            if (Replaced.Contains(n.Name)) return "inline-block";
            return BlockTags.Contains(n.Name) ? "block" : "inline";
        }

        /// <summary>Boxes that have a client area (all but inline and hidden ones).</summary>
        internal static bool IsBlockBox(HtmlNode n)
        {
            string d = DisplayOf(n);
            return d != "inline" && d != "none";
        }

        internal static int BorderOf(HtmlNode n)
        {
            switch (n.Name)
            {
                case "table":
                    return TableBorder(n);
                case "td":
                case "th":
                    HtmlNode t = n.Ancestors("table").FirstOrDefault();
                    return t != null && TableBorder(t) > 0 ? 1 : 0;
                case "input":
                case "select":
                case "textarea":
                case "button":
                case "iframe":
                    return 2;
            }
            return 0;
        }

        private static int TableBorder(HtmlNode t)
        {
            HtmlAttribute a = t.Attributes["border"];
            if (a == null) return 0;
            int b;
            return int.TryParse(a.Value.Trim(), out b) ? Math.Max(b, 0) : 1;
        }

        private static int Px(HtmlNode n, string strName, int intOf, int intDefault)
        {
            string v;
            if (!HTMLStyleClass.Parse(n).TryGetValue(strName, out v)) v = n.GetAttributeValue(strName, "");
            v = v.Trim().ToLowerInvariant();
            int i;
            if (v.EndsWith("%") && int.TryParse(v.TrimEnd('%'), out i)) return intOf * i / 100;
            // A length in em, pt or any unit other than px and % gives the default here, while IE
            // converts it to pixels.
            if (int.TryParse(v.Replace("px", ""), out i)) return i;
            return intDefault;
        }
        #endregion

        #region Layout
        private void Zero(HtmlNode n, int x, int y)
        {
            mobjRects[n] = new Rectangle(x, y, 0, 0);
            foreach (HtmlNode c in n.ChildNodes) Zero(c, x, y);
        }

        private Size Measure(HtmlNode n)
        {
            mintMeasuring++;
            try
            {
                return Flow(n, 0, 0, Huge);
            }
            finally
            {
                mintMeasuring--;
            }
        }

        /// <summary>Lays the children of a box out from (x, y) within width w: blocks under one
        /// another, inline content in lines that wrap. Returns the width used and the height.</summary>
        private Size Flow(HtmlNode objParent, int x, int y, int w)
        {
            int cy = y, lx = x, lh = 0, maxW = 0;
            bool blnInLine = false;
            foreach (HtmlNode c in objParent.ChildNodes)
            {
                if (c.NodeType == HtmlNodeType.Text)
                {
                    string t = HTMLParse.Collapse(HtmlEntity.DeEntitize(c.InnerText));
                    if (t.Trim() == "") continue;
                    Rectangle u = Rectangle.Empty;
                    foreach (string word in t.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries))
                    {
                        string s = word + " ";
                        int ww = s.Length * CharWidth;
                        if (lx > x && lx + ww > x + w)
                        {
                            cy += Math.Max(lh, LineHeight);
                            lx = x;
                            lh = 0;
                        }
                        Rectangle r = new Rectangle(lx, cy, ww, LineHeight);
                        u = u.IsEmpty ? r : Rectangle.Union(u, r);
                        if (mintMeasuring == 0)
                        {
                            TextRuns.Add(new KeyValuePair<Rectangle, HtmlNode>(r, objParent));
                            TextRunText.Add(s);
                        }
                        lx += ww;
                        lh = Math.Max(lh, LineHeight);
                        blnInLine = true;
                    }
                    mobjRects[c] = u;
                    maxW = Math.Max(maxW, u.Right - x);
                    continue;
                }
                if (c.NodeType != HtmlNodeType.Element) continue;
                string d = DisplayOf(c);
                if (d == "none")
                {
                    Zero(c, lx, cy);
                    continue;
                }
                if (d == "inline" || d == "inline-block")
                {
                    if (c.Name == "br")
                    {
                        mobjRects[c] = new Rectangle(lx, cy, 0, LineHeight);
                        cy += Math.Max(lh, LineHeight);
                        lx = x;
                        lh = 0;
                        blnInLine = false;
                        continue;
                    }
                    Size n = Replaced.Contains(c.Name) ? ReplacedSize(c) : Measure(c);
                    if (lx > x && lx + n.Width > x + w)
                    {
                        cy += lh;
                        lx = x;
                        lh = 0;
                    }
                    Size s = Inline(c, lx, cy, Math.Max(x + w - lx, CharWidth), n);
                    lx += s.Width;
                    lh = Math.Max(lh, s.Height);
                    blnInLine = true;
                    maxW = Math.Max(maxW, lx - x);
                    continue;
                }
                if (blnInLine)
                {
                    cy += lh;
                    lx = x;
                    lh = 0;
                    blnInLine = false;
                }
                Size b = d == "table" ? Table(c, x, cy, w) : Block(c, x, cy, w);
                cy += b.Height;
                maxW = Math.Max(maxW, b.Width);
            }
            if (blnInLine) cy += lh;
            return new Size(maxW, cy - y);
        }

        private Size Inline(HtmlNode c, int x, int y, int w, Size n)
        {
            if (Replaced.Contains(c.Name))
            {
                mobjRects[c] = new Rectangle(x, y, n.Width, n.Height);
                foreach (HtmlNode k in c.ChildNodes) Zero(k, x, y);
                if (c.Name == "button") Flow(c, x + 8, y + 3, Math.Max(n.Width - 16, CharWidth));
                return n;
            }
            Size s = Flow(c, x, y, w);
            Size r = new Size(s.Width, Math.Max(s.Height, LineHeight));
            mobjRects[c] = new Rectangle(x, y, r.Width, r.Height);
            return r;
        }

        private Size ReplacedSize(HtmlNode c)
        {
            switch (c.Name)
            {
                case "img":
                    // An image without a width or height is 24 by 24 here because no image is
                    // loaded, while IE uses the image's own size.
                    return new Size(Px(c, "width", 0, 24), Px(c, "height", 0, 24));
                case "iframe":
                    return new Size(Px(c, "width", View.Width, 300), Px(c, "height", View.Height, 150));
                case "textarea":
                    return new Size(Px(c, "width", 0, c.GetAttributeValue("cols", 20) * CharWidth + 8), Px(c, "height", 0, c.GetAttributeValue("rows", 2) * LineHeight + 8));
                case "select":
                    int sz = c.GetAttributeValue("size", 1);
                    int ow = c.Descendants("option").Select(o => HTMLParse.Collapse(HtmlEntity.DeEntitize(o.InnerText)).Trim().Length).DefaultIfEmpty(0).Max();
                    return new Size(Px(c, "width", 0, Math.Max(ow * CharWidth + 30, 50)), sz > 1 ? sz * LineHeight + 4 : 22);
                case "button":
                    Size m = Measure(c);
                    return new Size(Px(c, "width", 0, m.Width + 16), Px(c, "height", 0, Math.Max(m.Height, LineHeight) + 6));
            }
            string t = c.GetAttributeValue("type", "text").ToLowerInvariant();
            switch (t)
            {
                case "checkbox":
                case "radio":
                    return new Size(20, 20);
                case "submit":
                case "reset":
                case "button":
                    string v = HtmlEntity.DeEntitize(c.GetAttributeValue("value", t == "reset" ? "Reset" : (t == "submit" ? "Submit Query" : "")));
                    return new Size(Px(c, "width", 0, v.Length * CharWidth + 16), 24);
                case "image":
                    return new Size(Px(c, "width", 0, 24), Px(c, "height", 0, 24));
                case "file":
                    return new Size(230, 22);
            }
            int n = c.GetAttributeValue("size", 0);
            return new Size(Px(c, "width", 0, n > 0 ? n * CharWidth + 6 : 150), Px(c, "height", 0, 22));
        }

        /// <summary>
        /// A block gets no margins here and float and position are ignored, while IE gives p,
        /// headings and lists default vertical margins and takes floated or positioned boxes out of
        /// the flow.
        /// </summary>
        private Size Block(HtmlNode c, int x, int y, int w)
        {
            int bw = BorderOf(c);
            int pad = c.Name == "ul" || c.Name == "ol" ? 40 : 0;
            int ww = Math.Min(Px(c, "width", w, w), w);
            if (c.Name == "hr")
            {
                mobjRects[c] = new Rectangle(x, y + 6, ww, 2);
                return new Size(0, 14);
            }
            Size s = Flow(c, x + bw + pad, y + bw, Math.Max(ww - 2 * bw - pad, CharWidth));
            int h = Px(c, "height", 0, s.Height + 2 * bw);
            mobjRects[c] = new Rectangle(x, y, ww, h);
            return new Size(s.Width + 2 * bw + pad, h);
        }

        private sealed class Cell
        {
            internal HtmlNode Node;
            internal int Row, Col, ColSpan, RowSpan;
        }

        private Size Table(HtmlNode t, int x, int y, int w)
        {
            int border = TableBorder(t);
            int spacing = t.GetAttributeValue("cellspacing", 2);
            int pad = t.GetAttributeValue("cellpadding", 1);
            int cb = border > 0 ? 1 : 0;
            int top = y;

            foreach (HtmlNode c in t.ChildNodes.Where(n => n.Name == "caption"))
                top += Block(c, x, top, w).Height;

            List<HtmlNode> rows = t.ChildNodes.Where(n => n.Name == "thead").Concat(t.ChildNodes.Where(n => n.Name == "tbody")).Concat(t.ChildNodes.Where(n => n.Name == "tfoot"))
                                   .SelectMany(s => s.ChildNodes.Where(n => n.Name == "tr")).ToList();
            List<Cell> cells = new List<Cell>();
            HashSet<long> taken = new HashSet<long>();
            int ncols = 0;
            for (int r = 0; r < rows.Count; r++)
            {
                int col = 0;
                foreach (HtmlNode td in rows[r].ChildNodes.Where(n => n.Name == "td" || n.Name == "th"))
                {
                    while (taken.Contains(((long)r << 32) | (uint)col)) col++;
                    Cell c = new Cell { Node = td, Row = r, Col = col, ColSpan = Math.Max(1, td.GetAttributeValue("colspan", 1)), RowSpan = Math.Max(1, td.GetAttributeValue("rowspan", 1)) };
                    c.RowSpan = Math.Min(c.RowSpan, rows.Count - r);
                    for (int i = 0; i < c.RowSpan; i++)
                        for (int j = 0; j < c.ColSpan; j++) taken.Add(((long)(r + i) << 32) | (uint)(col + j));
                    cells.Add(c);
                    col += c.ColSpan;
                    ncols = Math.Max(ncols, col);
                }
            }

            int[] colW = new int[ncols];
            foreach (Cell c in cells.Where(k => k.ColSpan == 1))
                colW[c.Col] = Math.Max(colW[c.Col], Math.Max(Px(c.Node, "width", 0, 0), Measure(c.Node).Width) + 2 * pad + 2 * cb);
            foreach (Cell c in cells.Where(k => k.ColSpan > 1))
            {
                int need = Measure(c.Node).Width + 2 * pad + 2 * cb - (c.ColSpan - 1) * spacing;
                int have = Enumerable.Range(c.Col, c.ColSpan).Sum(i => colW[i]);
                if (need > have)
                    for (int i = c.Col; i < c.Col + c.ColSpan; i++) colW[i] += (need - have) / c.ColSpan + 1;
            }
            int fixedW = spacing * (ncols + 1) + 2 * border;
            int natural = colW.Sum() + fixedW;
            int tw = Px(t, "width", w, -1);
            bool blnExplicit = tw >= 0;
            if (!blnExplicit) tw = Math.Min(natural, w);
            int avail = Math.Max(tw - fixedW, 0);
            int sum = colW.Sum();
            if (ncols > 0 && (sum > avail || (blnExplicit && sum < avail)))
            {
                for (int i = 0; i < ncols; i++) colW[i] = sum > 0 ? colW[i] * avail / sum : avail / ncols;
                colW[ncols - 1] += avail - colW.Sum();
            }
            int[] colX = new int[ncols];
            for (int i = 0, cx = x + border + spacing; i < ncols; i++)
            {
                colX[i] = cx;
                cx += colW[i] + spacing;
            }

            int[] rowY = new int[rows.Count];
            int[] rowH = new int[rows.Count];
            int ry = top + border + spacing;
            for (int r = 0; r < rows.Count; r++)
            {
                rowY[r] = ry;
                int h = 0;
                foreach (Cell c in cells.Where(k => k.Row == r))
                {
                    int cw = Enumerable.Range(c.Col, c.ColSpan).Sum(i => colW[i]) + spacing * (c.ColSpan - 1);
                    Size s = Flow(c.Node, colX[c.Col] + cb + pad, ry + cb + pad, Math.Max(cw - 2 * cb - 2 * pad, CharWidth));
                    int need = Math.Max(Px(c.Node, "height", 0, 0), Math.Max(s.Height, LineHeight) + 2 * pad + 2 * cb);
                    if (c.RowSpan == 1) h = Math.Max(h, need);
                    mobjRects[c.Node] = new Rectangle(colX[c.Col], ry, cw, need);
                }
                rowH[r] = Math.Max(h, Px(rows[r], "height", 0, 0));
                ry += rowH[r] + spacing;
            }
            foreach (Cell c in cells)
            {
                Rectangle r0 = mobjRects[c.Node];
                int h = Enumerable.Range(c.Row, c.RowSpan).Sum(i => rowH[i]) + spacing * (c.RowSpan - 1);
                mobjRects[c.Node] = new Rectangle(r0.X, r0.Y, r0.Width, Math.Max(h, r0.Height));
            }
            int inner = Math.Max(tw - 2 * border - 2 * spacing, 0);
            for (int r = 0; r < rows.Count; r++)
                mobjRects[rows[r]] = new Rectangle(x + border + spacing, rowY[r], inner, rowH[r]);
            foreach (HtmlNode s in t.ChildNodes.Where(n => n.Name == "thead" || n.Name == "tbody" || n.Name == "tfoot"))
            {
                List<Rectangle> rr = s.ChildNodes.Where(n => n.Name == "tr").Select(n => mobjRects[n]).ToList();
                mobjRects[s] = rr.Count == 0 ? new Rectangle(x + border, ry, inner, 0) : rr.Aggregate(Rectangle.Union);
            }
            int th = ry - top + border;
            mobjRects[t] = new Rectangle(x, top, tw, th);
            return new Size(tw, th + (top - y));
        }

        private void Frameset(HtmlNode fs, Rectangle r)
        {
            // Frames tile the frameset exactly here, with no space for borders, while IE draws
            // borders between frames unless frameborder is 0.
            mobjRects[fs] = r;
            string[] rowSpec = fs.GetAttributeValue("rows", "").Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries);
            string[] colSpec = fs.GetAttributeValue("cols", "").Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries);
            int[] hs = Split(rowSpec, r.Height);
            int[] ws = Split(colSpec, r.Width);
            List<HtmlNode> kids = fs.ChildNodes.Where(n => n.Name == "frame" || n.Name == "frameset").ToList();
            int k = 0, yy = r.Y;
            for (int i = 0; i < hs.Length; i++)
            {
                int xx = r.X;
                for (int j = 0; j < ws.Length; j++)
                {
                    if (k < kids.Count)
                    {
                        Rectangle cr = new Rectangle(xx, yy, ws[j], hs[i]);
                        if (kids[k].Name == "frameset") Frameset(kids[k], cr);
                        else mobjRects[kids[k]] = cr;
                        k++;
                    }
                    xx += ws[j];
                }
                yy += hs[i];
            }
            for (; k < kids.Count; k++) Zero(kids[k], r.X, r.Y);
            foreach (HtmlNode c in fs.ChildNodes.Where(n => n.NodeType == HtmlNodeType.Element && n.Name != "frame" && n.Name != "frameset")) Zero(c, r.X, r.Y);
        }

        /// <summary>Sizes of a frameset's rows or columns ("100,*,20%"): pixels, percent, then the rest shared by the stars.</summary>
        private static int[] Split(string[] spec, int total)
        {
            if (spec.Length == 0) return new[] { total };
            int[] s = new int[spec.Length];
            int stars = 0, used = 0;
            for (int i = 0; i < spec.Length; i++)
            {
                string v = spec[i].Trim();
                int n;
                if (v.EndsWith("%") && int.TryParse(v.TrimEnd('%'), out n)) s[i] = total * n / 100;
                else if (v.EndsWith("*")) { stars += v == "*" ? 1 : (int.TryParse(v.TrimEnd('*'), out n) ? n : 1); s[i] = -1; continue; }
                else if (int.TryParse(v.Replace("px", ""), out n)) s[i] = n;
                used += s[i];
            }
            int rest = Math.Max(total - used, 0);
            for (int i = 0; i < spec.Length; i++)
                if (s[i] < 0)
                {
                    string v = spec[i].Trim();
                    int n;
                    int weight = v == "*" ? 1 : (int.TryParse(v.TrimEnd('*'), out n) ? n : 1);
                    s[i] = stars > 0 ? rest * weight / stars : 0;
                }
            return s;
        }
        #endregion
    }
}
