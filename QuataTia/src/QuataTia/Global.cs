/*
 * Declares delegate types and one enumeration shared by the event-handling classes.
 * DHTMLEventFunct and DHTMLEvent are the handler shapes for the two thread wrappers. The
 * DWebBrowserEvent_ and DShellWindowsEvent_ delegates carry browser and shell-window event
 * arguments plus added thread ID or keep-alive parameters. genmIHTMLEventObjButton names mouse
 * button combinations.
 */
using System;
namespace QuataTia
{
    public delegate bool DHTMLEventFunct(mshtml.IHTMLEventObj obj);    // Set the method to be passed to DHTMLEventHandlerFunctThread
    /// <summary>
    /// Handler type of DHTMLEventHandlerThread; unlike DHTMLEventFunct it returns nothing.
    /// </summary>
    public delegate void DHTMLEvent(mshtml.IHTMLEventObj obj);
    
    // SHDocVw Events C#
    public delegate void DWebBrowserEvent_BeforeNavigate2(object pDisp, ref object URL, ref object Flags, ref object TargetFrameName, ref object PostData, ref object Headers, ref bool Cancel, int intWebBrowserEventThreadID);
    public delegate void DWebBrowserEvent_DocumentComplete(object pDisp, ref object URL, int intWebBrowserEventThreadID, ref bool blnKeepThreadAlive);
    public delegate void DWebBrowserEvent_DownloadBegin(int intWebBrowserEventThreadID);
    public delegate void DWebBrowserEvent_DownloadComplete(int intWebBrowserEventThreadID);
    public delegate void DWebBrowserEvent_FileDownload(bool ActiveDocument, ref bool Cancel, int intWebBrowserEventThreadID);
    public delegate void DWebBrowserEvent_NavigateComplete2(object pDisp, ref object URL, int intWebBrowserEventThreadID);
    public delegate void DWebBrowserEvent_NewWindow2(ref object ppDisp, ref bool Cancel, int intWebBrowserEventThreadID);
    public delegate void DWebBrowserEvent_ProgressChange(int Progress, int ProgressMax, int intWebBrowserEventThreadID);

    // DSHEventsInterface
    // http://msdn.microsoft.com/workshop/browser/webbrowser/reference/interfaces/dshellwindowsevents/dshellwindowsevents.asp
    public delegate void DShellWindowsEvent_WindowRegistered(int intCookie, ref SHDocVw.WebBrowser objWebBrowser, ref bool blnKeepThreadAlive);
    public delegate void DShellWindowsEvent_WindowRevoked(int intCookie);


    // *** GLOBAL ENUMERATIONS ***
    #region enmIHTMLEventObjButton - moved to QuataTia.dll
    public enum genmIHTMLEventObjButton: uint
    {
        /// <summary>
        /// The values are bit masks: Left 1, Right 2, Middle 4, and each combination is their sum.
        /// For example, LeftMiddle 5 = 1 + 4 and LeftRightMiddle 7 = 1 + 2 + 4.
        /// </summary>
        None = 0,
        Left = 1,
        Right = 2,
        LeftAndRight = 3,
        Middle = 4,
        LeftMiddle = 5,
        RightMiddle = 6,
        LeftRightMiddle = 7
    };
    #endregion
}
