// stand-in: the resource-key class of the writer options; returns each key as text.
namespace Brivelin.PrilaZo.IO
{
    /// <summary>
    /// Stand-in for the missing resource class: each member returns its own name as text.
    /// </summary>
    internal static class PpStrings
    {
        public static string FilesDisplayName { get { return "FilesDisplayName"; } }
        public static string HeightDescr { get { return "HeightDescr"; } }
        public static string IODisplayName { get { return "IODisplayName"; } }
        public static string ImageFileDescr { get { return "ImageFileDescr"; } }
        public static string ImageFileDescription { get { return "ImageFileDescription"; } }
        public static string ImageHeightDescription { get { return "ImageHeightDescription"; } }
        public static string ImageWidthDesc { get { return "ImageWidthDesc"; } }
        public static string ImageWidthDescription { get { return "ImageWidthDescription"; } }
        public static string IncludeObjectsDescription { get { return "IncludeObjectsDescription"; } }
        public static string IncludeTexturesDescription { get { return "IncludeTexturesDescription"; } }
        public static string ObjectFilesDescr { get { return "ObjectFilesDescr"; } }
        public static string ObjectTexturesDescr { get { return "ObjectTexturesDescr"; } }
        public static string WriteImageDescr { get { return "WriteImageDescr"; } }
        public static string WriteImageDescription { get { return "WriteImageDescription"; } }
    }
}
