// Stand-in for Microsoft.Office.Interop.Excel, the automation library of Excel (a host program).
// A plain stand-in: an Application holds its workbooks by name in memory; each workbook has one
// window with a caption and a window handle. No cells, no file contents: the parts only track
// workbooks by window and by name. The handles are the host's own numbers (not X windows);
// NativeOM answers for them what Windows' AccessibleObjectFromWindow(hwnd, OBJID_NATIVEOM) gives.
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
            Hwnd = NativeOM.NewHandle(null);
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
            Hwnd = NativeOM.NewHandle(this);
        }

        public int Hwnd { get; }
        public string Caption => mobjBook.Name;
        public Application Application => mobjBook.Application;
    }

    /// <summary>
    /// The object model Excel hands out for one of its workbook windows, as Windows'
    /// AccessibleObjectFromWindow(hwnd, OBJID_NATIVEOM, IID_IDispatch) returns it: the Window.
    /// Handles are numbered from &amp;H7E000000, above every X window id (those use 29 bits).
    /// </summary>
    public static class NativeOM
    {
        private static readonly Dictionary<long, Window> mcolWindows = new Dictionary<long, Window>();
        private static int mintLastHandle = 0x7E000000;

        /// <summary>The workbook Window behind hwnd; Nothing for any other window.</summary>
        public static Window FromHwnd(IntPtr hwnd)
        {
            lock (mcolWindows) return mcolWindows.TryGetValue(hwnd.ToInt64(), out Window objWindow) ? objWindow : null;
        }

        internal static int NewHandle(Window objWindow)
        {
            lock (mcolWindows)
            {
                int intHandle = ++mintLastHandle;
                if (objWindow != null) mcolWindows[intHandle] = objWindow;
                return intHandle;
            }
        }

        internal static void ReleaseHandle(int intHandle)
        {
            lock (mcolWindows) mcolWindows.Remove(intHandle);
        }
    }
}
