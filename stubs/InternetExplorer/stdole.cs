// Stand-in for the OLE Automation type library's picture object (stdole.StdPicture): an OLE picture
// holding a bitmap handle (HBITMAP), as Bitmap.GetHbitmap gives and Image.FromHbitmap reads.
namespace stdole
{
    public class StdPicture
    {
        /// <summary>The bitmap handle (OLE_HANDLE); 0 for a picture without a bitmap.</summary>
        public int Handle { get; set; }
    }
}
