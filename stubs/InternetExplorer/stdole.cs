// Stand-in for the OLE Automation type library's picture object (stdole.StdPicture): an OLE picture
// holding a bitmap handle (HBITMAP), as Bitmap.GetHbitmap gives and Image.FromHbitmap reads.
using System;
using System.Drawing;

namespace stdole
{
    public class StdPicture
    {
        /// <summary>The bitmap handle (OLE_HANDLE, as wide as the host's handles); 0 for a picture without a bitmap.</summary>
        public long Handle { get; set; }

        /// <summary>Width of the bitmap in HIMETRIC units (0.01 mm), as OLE pictures give it.</summary>
        public int Width { get { return Himetric(true); } }

        /// <summary>Height of the bitmap in HIMETRIC units.</summary>
        public int Height { get { return Himetric(false); } }

        private int Himetric(bool blnWidth)
        {
            if (Handle == 0) return 0;
            using (Image i = Image.FromHbitmap(new IntPtr(Handle)))
                return (int)Math.Round((blnWidth ? i.Width / i.HorizontalResolution : i.Height / i.VerticalResolution) * 2540);
        }
    }
}
