// stand-in: the serialization keys of the sill properties; each member holds its own name.
namespace Brivelin.CyAEC.Elements.Openings
{
    /// <summary>
    /// stand-in: the serialization keys of the sill properties; the table is in no file, so each member holds its own name.
    /// </summary>
    internal static class Cy
    {
        public const string Angle = "Angle";
        public const string BottomUsesAngle = "BottomUsesAngle";
        public const string ExtendDepth = "ExtendDepth";
        public const string ExtendLeft = "ExtendLeft";
        public const string ExtendRight = "ExtendRight";
        public const string FrontOrthogonalToTop = "FrontOrthogonalToTop";
        public const string Inside = "Inside";
        public const string Outside = "Outside";
        public const string PosOffset = "PosOffset";
        public const string PositionalOffset = "PositionalOffset";
        public const string TexTransform = "TexTransform";
        public const string TextureTransform = "TextureTransform";
        public const string Thickness = "Thickness";
        public const string Type = "Type";
    }
}
