using System;

namespace FenreBex
{
    /// <summary>
    /// AccessibleObjectFromWindow(hwnd, OBJID_NATIVEOM, ...) for the two hosts whose object model the
    /// program asks for by window handle, Excel and Acrobat. Their stand-ins (stubs/Excel,
    /// stubs/Acrobat) run in this process and answer for their own windows, so these two overloads
    /// ask them directly instead of oleacc.
    /// </summary>
    public partial class CWin32APIHelper
    {
        private static HRESULT AccessibleObjectFromWindow(int hwnd, uint dwObjectID, byte[] riid, ref Excel.Window ppvObject)
        {
            ppvObject = (dwObjectID == OBJID_NATIVEOM) ? Microsoft.Office.Interop.Excel.NativeOM.FromHwnd(new IntPtr(hwnd)) : null;
            return (ppvObject != null) ? HRESULT.S_OK : HRESULT.E_FAIL;
        }

        private static HRESULT AccessibleObjectFromWindow(int hwnd, uint dwObjectID, byte[] riid, ref AcrobatAccessLib.IPDDomDocument ppvObject)
        {
            ppvObject = (dwObjectID == OBJID_NATIVEOM) ? AcrobatAccessLib.NativeOM.FromHwnd(new IntPtr(hwnd)) : null;
            return (ppvObject != null) ? HRESULT.S_OK : HRESULT.E_FAIL;
        }
    }
}
