using System;

namespace FenreBex.Classes
{
    /// <summary>
    /// KNOWNFOLDERID values of the folders GetKnownFolder resolves through SHGetKnownFolderPath.
    /// </summary>
    public static class CKnownFolder
    {
        public static readonly Guid Contacts = new Guid("56784854-C6CB-462B-8169-88E350ACB882");
        public static readonly Guid Downloads = new Guid("374DE290-123F-4565-9164-39C4925E467B");
        public static readonly Guid Links = new Guid("BFB9D5E0-C6A9-404C-B2B2-AE6DB6AF4968");
        public static readonly Guid LocalAppData = new Guid("F1B32785-6FBA-4FCF-9D55-7B8E7F157091");
        public static readonly Guid Music = new Guid("4BD8D571-6D19-48D3-BE97-422220080E43");
        public static readonly Guid Pictures = new Guid("33E28130-4E1E-4676-835A-98395C3BC3BB");
        public static readonly Guid Videos = new Guid("18989B1D-99B5-455B-841C-AB7C74E4DDFC");
    }
}
