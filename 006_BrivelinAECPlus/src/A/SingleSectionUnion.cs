using Brivelin.AECPlus.Elements.Roof;
namespace A
{
    /// <summary>
    /// A roof section without an opposite one: its outlines hold trimmers, but with no rafters
    /// across from its own it makes no tie piece region.
    /// </summary>
    class SingleSectionUnion : SectionUnion
    {
        public SingleSectionUnion(BaseRoofSection section) : base(section, null) { }

        public override TiePieceRegionCollection GetRegions()
        {
            return new TiePieceRegionCollection();
        }
    }
}
