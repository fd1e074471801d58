// stand-in: the CAD import library's message texts.
namespace CADImport.Literals
{
    public static class Messages
    {
        public const string DwgNotSupported = "DWG files cannot be read: this CAD import library reads DXF only.";
        public const string UnknownFormat = "Unknown file format: this CAD import library reads DXF only.";
        public const string NotDxf = "The file is not an ASCII DXF file.";
        public const string OpenFilter = "DXF files (*.dxf)|*.dxf|DWG files (*.dwg)|*.dwg|All files (*.*)|*.*";
    }
}
