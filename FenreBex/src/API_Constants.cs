namespace FenreBex
{
    /// <summary>
    /// Windows API constants for callers that pass them to their own declarations.
    /// </summary>
    public static class API_Constants
    {
        /// <summary>
        /// Window messages typed as unsigned integers (the Msg parameter of SendMessage/SendMessageTimeout).
        /// </summary>
        public static class StrUnsigned
        {
            public const uint WM_GETTEXT = 0x000D;
            public const uint WM_GETTEXTLENGTH = 0x000E;
        }
    }
}
