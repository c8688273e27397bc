using System;
using System.Runtime.InteropServices;

namespace FenreBex.StructTypes
{
    /// <summary>
    /// Windows RECT: edges in pixels, Right and Bottom exclusive.
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    public struct RECT
    {
        public int Left;
        public int Top;
        public int Right;
        public int Bottom;
    }

    /// <summary>
    /// Windows POINT in pixels.
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    public struct POINT
    {
        public int X;
        public int Y;
    }

    /// <summary>
    /// The OLE VARIANT as raw storage (type tag, reserved words, and the pointer-sized value pair);
    /// only VariantClear reads it.
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    public struct VARIANTARG
    {
        public ushort vt;
        public ushort wReserved1;
        public ushort wReserved2;
        public ushort wReserved3;
        public IntPtr data1;
        public IntPtr data2;
    }
}
