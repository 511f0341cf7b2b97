namespace Autodesk.Belretec
{
    /// <summary>
    /// Constants are compiled into each caller, so any change requires rebuilding every assembly
    /// that reads them.
    /// </summary>
    class AssemblyInformation
    {
        public const string BuildTag = "C3D_16PP1_Prod64_57.0";
        public const string Comments = "";
        public const string CompanyName = "Example Software Corp.";
        public const string ProductName = "AutoCAD Civil 3D";
        public const string ProductVersion = "10.5.57.0";
        public const string LegalTrademarks = "";
        public const string CopyrightNotice = "©Example Software Corp. 1998-2016. All rights reserved.";
        public const string FileVersion = "10.5.57.0";
    }
}
