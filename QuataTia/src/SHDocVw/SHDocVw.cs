/*
 * COM interop declarations for the shell windows event source. DShellWindowsEvents is the dispatch
 * interface whose two methods are called by dispatch ID with a window cookie.
 * DShellWindowsEvents_Event, linked to it by ComEventInterface, exposes the same notifications as
 * .NET events typed by the two cookie-only delegates below.
 */
namespace SHDocVw
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    [ComImport, InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType((short) 0x1050), Guid("FE4106E0-399A-11D0-A48C-00A0C90A8F39")]
    public interface DShellWindowsEvents
    {
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(200)]
        void WindowRegistered([In] int lCookie);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0xc9)]
        void WindowRevoked([In] int lCookie);
    }

    [ComImport, ComEventInterface(typeof(DShellWindowsEvents), typeof(DShellWindowsEvents)), TypeLibType((short) 4240), Guid("EAB22AC0-30C1-11CF-A7EB-0000C05BAE0B")]
    public interface DShellWindowsEvents_Event
    {

        /// <summary>
        /// Handlers of these events receive only the cookie, not the window. The
        /// DShellWindowsEvent_ delegates in the QuataTia namespace are separate types with more
        /// parameters.
        /// </summary>
        event DShellWindowsEvents_WindowRegisteredEventHandler WindowRegistered;

        event DShellWindowsEvents_WindowRevokedEventHandler WindowRevoked;
    }

    [Guid("EAB22AC0-30C1-11CF-A7EB-0000C05BAE0B")]
    public delegate void DShellWindowsEvents_WindowRegisteredEventHandler([In] int lCookie);

    [Guid("EAB22AC0-30C1-11CF-A7EB-0000C05BAE0B")]
    public delegate void DShellWindowsEvents_WindowRevokedEventHandler([In] int lCookie);
}
