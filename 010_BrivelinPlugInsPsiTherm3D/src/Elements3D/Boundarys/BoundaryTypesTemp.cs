namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.Boundarys
{
    /// <summary>
    /// The boundary definition of one boundary element for the protocol: its type and its table
    /// entries (horizontal, downward, upward heat flow).
    /// </summary>
    public class BoundaryTypesTemp
    {
        private readonly BoundaryType boundType;
        private readonly Boundary4108Entry[] entries;

        public BoundaryTypesTemp(BoundaryType boundType, Boundary4108Entry[] entries)
        {
            this.boundType = boundType;
            this.entries = entries;
        }

        public BoundaryType BoundType
        {
            get { return boundType; }
        }

        public Boundary4108Entry[] WL()
        {
            return entries;
        }
    }
}
