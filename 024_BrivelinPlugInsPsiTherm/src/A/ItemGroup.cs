using Brivelin;
using Brivelin.CyMath;
using System.Collections.Generic;

namespace A
{
    /// <summary>
    /// Groups one main line with the lines related to it.
    /// </summary>
    class ItemGroup
    {
        public XE Main;
        public List<XE> Related = new List<XE>();

        public ItemGroup(XE main)
        {
            this.Main = main;
        }
    }

}
