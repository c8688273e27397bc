// Stand-in for Microsoft.Office.Interop.Excel, the automation library of Excel (a host program).
// A plain stand-in: an Application holds its workbooks by name in memory; each workbook has one
// window with a caption and a window handle. No cells, no file contents: the parts only track
// workbooks by window and by name. As Excel does, a running Application shows a main window of
// class XLMAIN on the display, and each workbook a window of class EXCEL7 inside it (X windows of
// the stand-in's own connection; without a display, numbers of the stand-in's own); NativeOM
// answers for them what Windows' AccessibleObjectFromWindow(hwnd, OBJID_NATIVEOM) gives.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;

namespace Microsoft.Office.Interop.Excel
{
    /// <summary>One running Excel: its main window and its open workbooks.</summary>
    [ProgId("Excel.Application")]
    public class Application
    {
        private readonly List<Workbook> mcolWorkbooks = new List<Workbook>();
        private int mintNextBookNumber = 1;

        public Application()
        {
            Hwnd = NativeOM.NewHandle(null, 0, "XLMAIN", "Microsoft Excel");
            Workbooks = new Workbooks(this);
        }

        /// <summary>Handle of the main (XLMAIN) window.</summary>
        public int Hwnd { get; }
        public Workbooks Workbooks { get; }

        /// <summary>The workbook opened, added or activated last; Nothing when none is open.</summary>
        public Workbook ActiveWorkbook
        {
            get { lock (mcolWorkbooks) return mcolWorkbooks.Count == 0 ? null : mcolWorkbooks[mcolWorkbooks.Count - 1]; }
        }

        internal List<Workbook> Books => mcolWorkbooks;
        internal string NextBookName() => "Book" + mintNextBookNumber++;
    }

    /// <summary>The open workbooks of one Application (1-based, as in Excel).</summary>
    public class Workbooks : IEnumerable
    {
        private readonly Application mobjApp;
        internal Workbooks(Application objApp) { mobjApp = objApp; }

        public Application Application => mobjApp;
        public int Count { get { lock (mobjApp.Books) return mobjApp.Books.Count; } }

        public Workbook this[object Index]
        {
            get
            {
                lock (mobjApp.Books)
                {
                    if (Index is string strName)
                    {
                        var objBook = mobjApp.Books.Find(b => string.Equals(b.Name, strName, StringComparison.OrdinalIgnoreCase));
                        if (objBook == null) throw new COMException("Subscript out of range", unchecked((int)0x8002000B));
                        return objBook;
                    }
                    int intIndex = Convert.ToInt32(Index);
                    if (intIndex < 1 || intIndex > mobjApp.Books.Count) throw new COMException("Subscript out of range", unchecked((int)0x8002000B));
                    return mobjApp.Books[intIndex - 1];
                }
            }
        }

        /// <summary>A new empty workbook ("Book1", "Book2", ...), which becomes active.</summary>
        public Workbook Add(object Template = null)
        {
            lock (mobjApp.Books) return AddBook(mobjApp.NextBookName(), null);
        }

        /// <summary>Opens an existing file as a workbook named by its file name, which becomes active.</summary>
        public Workbook Open(string Filename)
        {
            string strFullName = Path.GetFullPath(Filename);
            if (!File.Exists(strFullName))
                throw new COMException("'" + Filename + "' could not be found.", unchecked((int)0x800A03EC));
            string strName = Path.GetFileName(strFullName);
            lock (mobjApp.Books)
            {
                if (mobjApp.Books.Exists(b => string.Equals(b.Name, strName, StringComparison.OrdinalIgnoreCase)))
                    throw new COMException("A document with the name '" + strName + "' is already open.", unchecked((int)0x800A03EC));
                return AddBook(strName, strFullName);
            }
        }

        private Workbook AddBook(string strName, string strFullName)
        {
            var objBook = new Workbook(mobjApp, strName, strFullName);
            mobjApp.Books.Add(objBook);
            return objBook;
        }

        public IEnumerator GetEnumerator()
        {
            lock (mobjApp.Books) return mobjApp.Books.ToArray().GetEnumerator();
        }
    }

    /// <summary>An open workbook with its one window.</summary>
    public class Workbook
    {
        private readonly string mstrFullName;

        internal Workbook(Application objApp, string strName, string strFullName)
        {
            Application = objApp;
            Name = strName;
            mstrFullName = strFullName;
            Windows = new Windows(new Window(this));
        }

        public Application Application { get; }
        public string Name { get; }
        /// <summary>The file's full path; the name alone for a workbook never saved.</summary>
        public string FullName => mstrFullName ?? Name;
        public Windows Windows { get; }

        /// <summary>Closes the workbook: it leaves Workbooks and its window goes away.</summary>
        public void Close(object SaveChanges = null)
        {
            lock (Application.Books) Application.Books.Remove(this);
            foreach (Window objWindow in Windows) NativeOM.ReleaseHandle(objWindow.Hwnd);
        }
    }

    /// <summary>The windows of one workbook (1-based).</summary>
    public class Windows : IEnumerable
    {
        private readonly Window[] maryWindows;
        internal Windows(params Window[] aryWindows) { maryWindows = aryWindows; }

        public int Count => maryWindows.Length;
        public Window this[object Index] => maryWindows[Convert.ToInt32(Index) - 1];
        public IEnumerator GetEnumerator() => maryWindows.GetEnumerator();
    }

    /// <summary>A workbook window (class EXCEL7 in Excel); its caption is the workbook's name.</summary>
    public class Window
    {
        private readonly Workbook mobjBook;

        internal Window(Workbook objBook)
        {
            mobjBook = objBook;
            Hwnd = NativeOM.NewHandle(this, objBook.Application.Hwnd, "EXCEL7", objBook.Name);
        }

        public int Hwnd { get; }
        public string Caption => mobjBook.Name;
        public Application Application => mobjBook.Application;
    }

    /// <summary>
    /// The object model Excel hands out for one of its workbook windows, as Windows'
    /// AccessibleObjectFromWindow(hwnd, OBJID_NATIVEOM, IID_IDispatch) returns it: the Window.
    /// </summary>
    public static class NativeOM
    {
        private static readonly Dictionary<long, Window> mcolWindows = new Dictionary<long, Window>();
        private static int mintLastHandle = 0x7E000000;
        private static IntPtr mhDisplay;

        [StructLayout(LayoutKind.Sequential)]
        private struct XClassHint { public string res_name, res_class; }

        [DllImport("libX11")] private static extern IntPtr XOpenDisplay(IntPtr name);
        [DllImport("libX11")] private static extern IntPtr XDefaultRootWindow(IntPtr display);
        [DllImport("libX11")] private static extern IntPtr XCreateSimpleWindow(IntPtr display, IntPtr parent, int x, int y, uint width, uint height, uint border, UIntPtr borderPixel, UIntPtr background);
        [DllImport("libX11")] private static extern int XSetClassHint(IntPtr display, IntPtr w, ref XClassHint hint);
        [DllImport("libX11")] private static extern int XStoreName(IntPtr display, IntPtr w, string name);
        [DllImport("libX11")] private static extern int XMapWindow(IntPtr display, IntPtr w);
        [DllImport("libX11")] private static extern int XDestroyWindow(IntPtr display, IntPtr w);
        [DllImport("libX11")] private static extern int XFlush(IntPtr display);

        /// <summary>The workbook Window behind hwnd; Nothing for any other window.</summary>
        public static Window FromHwnd(IntPtr hwnd)
        {
            lock (mcolWindows) return mcolWindows.TryGetValue(hwnd.ToInt64(), out Window objWindow) ? objWindow : null;
        }

        /// <summary>A shown window of the class, inside parent (0: a top-level window).</summary>
        internal static int NewHandle(Window objWindow, int intParent, string strClass, string strCaption)
        {
            lock (mcolWindows)
            {
                int intHandle;
                try
                {
                    if (mhDisplay == IntPtr.Zero) mhDisplay = XOpenDisplay(IntPtr.Zero);
                }
                catch (DllNotFoundException) { }
                if (mhDisplay == IntPtr.Zero) intHandle = ++mintLastHandle;
                else
                {
                    int intCascade = 24 * (mcolWindows.Count % 10);
                    IntPtr w = intParent == 0
                        ? XCreateSimpleWindow(mhDisplay, XDefaultRootWindow(mhDisplay), 100 + intCascade, 80 + intCascade, 800, 600, 0, UIntPtr.Zero, new UIntPtr(0xFFFFFF))
                        : XCreateSimpleWindow(mhDisplay, new IntPtr(intParent), 10 + intCascade, 70 + intCascade, 760, 500, 0, UIntPtr.Zero, new UIntPtr(0xFFFFFF));
                    XClassHint objHint = new XClassHint { res_name = strClass, res_class = strClass };
                    XSetClassHint(mhDisplay, w, ref objHint);
                    XStoreName(mhDisplay, w, strCaption);
                    XMapWindow(mhDisplay, w);
                    XFlush(mhDisplay);
                    intHandle = w.ToInt32();
                }
                if (objWindow != null) mcolWindows[intHandle] = objWindow;
                return intHandle;
            }
        }

        internal static void ReleaseHandle(int intHandle)
        {
            lock (mcolWindows)
            {
                mcolWindows.Remove(intHandle);
                if (mhDisplay != IntPtr.Zero && intHandle < 0x7E000000)
                {
                    XDestroyWindow(mhDisplay, new IntPtr(intHandle));
                    XFlush(mhDisplay);
                }
            }
        }
    }
}
