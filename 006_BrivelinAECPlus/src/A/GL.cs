using Brivelin.AECPlus.Elements.Roof;
namespace A
{
    /// <summary>
    /// A roof section without an opposite one: its outlines hold trimmers, but with no rafters
    /// across from its own it makes no tie piece region.
    /// </summary>
    class GL : CL
    {
        public GL(BaseRoofSection section) : base(section, null) { }

        public override UL M()
        {
            return new UL();
        }
    }
}
