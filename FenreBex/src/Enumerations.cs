using System;

namespace FenreBex
{
    // *** GLOBAL ENUMERATIONS ***
    // The Win32 enumerations that CWin32APIHelper's methods take and that callers name as
    // FenreBex.genmX. Members carry the numbers the Win32 API defines; where callers spell one
    // constant several ways, the other spellings are aliases of the same number.

    #region genmShowWindow
    /// <summary>
    /// The nCmdShow values of ShowWindow and ShowWindowAsync (SW_*).
    /// </summary>
    public enum genmShowWindow : int
    {
        /// <summary>
        /// SW_HIDE (0): hides the window and activates another one.
        /// </summary>
        HIDE = 0,
        /// <summary>
        /// SW_SHOWNOACTIVATE (4): shows the window at its last size and position without
        /// activating it.
        /// </summary>
        SHOWNOACTIVATE = 4,
        /// <summary>
        /// SW_SHOW (5): activates the window and shows it at its current size and position.
        /// </summary>
        SW_SHOW = 5,
        genmShowWindow_Show = SW_SHOW,
        /// <summary>
        /// SW_RESTORE (9): activates the window and restores a minimized or maximized window to
        /// its normal size and position.
        /// </summary>
        SW_RESTORE = 9,
        gintSW_RESTORE = SW_RESTORE,
        WinShowWindow_SW_RESTORE = SW_RESTORE,
        genmShowWindow_Restore = SW_RESTORE
    }
    #endregion

    #region genmGetWindowRelationship
    /// <summary>
    /// The uCmd values of GetWindow (GW_*). Visual Basic callers also write GW_HwndNext, which
    /// names GW_HWNDNEXT because Visual Basic ignores case.
    /// </summary>
    public enum genmGetWindowRelationship : uint
    {
        /// <summary>
        /// GW_HWNDNEXT (2): the window below the given one in the Z order.
        /// </summary>
        GW_HWNDNEXT = 2,
        /// <summary>
        /// GW_OWNER (4): the owner window of the given window.
        /// </summary>
        GW_OWNER = 4,
        /// <summary>
        /// GW_CHILD (5): the child window at the top of the Z order, that is, the first child.
        /// </summary>
        GW_CHILD = 5,
        GW_ChildFirst = GW_CHILD
    }
    #endregion

    #region genmSetWindowPos
    /// <summary>
    /// The uFlags of SetWindowPos. SetWindowPos_API passes the value on unchanged, so a caller
    /// hands in the SWP_* flags it wants as a number; the parts name no member.
    /// </summary>
    [Flags]
    public enum genmSetWindowPos : uint
    {
    }
    #endregion

    #region genmSendMessageTimeoutFlags
    /// <summary>
    /// The fuFlags of SendMessageTimeout (SMTO_*), combined with Or.
    /// </summary>
    [Flags]
    public enum genmSendMessageTimeoutFlags : uint
    {
        /// <summary>
        /// SMTO_BLOCK (1): the calling thread processes no other requests while it waits.
        /// </summary>
        SMTO_BLOCK = 0x0001,
        /// <summary>
        /// SMTO_ABORTIFHUNG (2): returns at once when the receiving process seems hung.
        /// </summary>
        SMTO_ABORTIFHUNG = 0x0002,
        /// <summary>
        /// SMTO_NOTIMEOUTIFNOTHUNG (8): the time-out does not elapse while the receiver still
        /// answers.
        /// </summary>
        SMTO_NOTIMEOUTIFNOTHUNG = 0x0008,
        /// <summary>
        /// SMTO_ERRORONEXIT (0x20): returns 0 when the receiving thread ends while it waits.
        /// </summary>
        SMTO_ERRORONEXIT = 0x0020
    }
    #endregion

    #region genmWndMsg
    /// <summary>
    /// Window messages that CWin32APIHelper sends or posts (WM_*).
    /// </summary>
    public enum genmWndMsg : uint
    {
        /// <summary>
        /// WM_GETTEXT (0x0D): copies the window's text into the buffer that lParam points to.
        /// </summary>
        WM_GETTEXT = 0x000D,
        /// <summary>
        /// WM_GETTEXTLENGTH (0x0E): returns the length of the window's text in characters.
        /// </summary>
        WM_GETTEXTLENGTH = 0x000E,
        /// <summary>
        /// Foxtrot's own message (WM_APP + 1, 0x8001), posted to every visible window to find
        /// the listener window; wParam carries the number RegisterWndMsg returned for
        /// "WM_FIND_LISTENER_WINDOW" and lParam the handle of the window that asks.
        /// </summary>
        WM_FIND_LISTENER_WINDOW = 0x8001
    }
    #endregion

    #region genmUserStatus
    /// <summary>
    /// What IsLocalAdmin found out about the current user: whether the user is an administrator
    /// and, where the system has User Account Control, whether the process runs elevated.
    /// Unknown is 0, so a status nothing has set reads as unknown.
    /// </summary>
    public enum genmUserStatus : int
    {
        Unknown = 0,
        gusUnknown = Unknown,
        ceStatusUnknown = Unknown,
        /// <summary>
        /// WindowsIdentity.GetCurrent returned nothing.
        /// </summary>
        Inaccessible_User_Identity = 1,
        /// <summary>
        /// The user's access token could not be read.
        /// </summary>
        Inaccessible_User_Token = 2,
        /// <summary>
        /// A system without User Account Control (older than Vista), administrator.
        /// </summary>
        No_UAC_Admin = 3,
        /// <summary>
        /// A system without User Account Control (older than Vista), not an administrator.
        /// </summary>
        No_UAC_NonAdmin = 4,
        /// <summary>
        /// User Account Control is switched off; administrator.
        /// </summary>
        UAC_Off_Admin = 5,
        /// <summary>
        /// User Account Control is on; not an administrator.
        /// </summary>
        UAC_NonAdmin = 6,
        /// <summary>
        /// User Account Control is on; administrator, and the process runs elevated.
        /// </summary>
        UAC_On_Admin_Elevated = 7,
        /// <summary>
        /// User Account Control is on; administrator, but the process runs with a filtered token.
        /// </summary>
        UAC_On_Admin_NonElevated = 8,
        /// <summary>
        /// The process runs as the LocalSystem account, which has administrator rights.
        /// </summary>
        genmUserStatus_Locally_Administrator_LocalSystem = 9,
        /// <summary>
        /// The process runs as the LocalSystem account; the administrator status is not known.
        /// </summary>
        genmUserStatus_Unknown_LocalSystem = 10
    }
    #endregion
}
