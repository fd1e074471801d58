/*
 * A timber list held as a tree: stories contain parts, parts contain materials, and materials
 * contain beams. Calling SortWooden on a part sorts the beams of each of its materials by name,
 * ignoring case, through WoodenSortCrit. The sums and sizes are plain public fields that start at
 * zero, and nothing in these classes sets them.
 */
using System;
using System.Collections.Generic;
namespace Brivelin.AECPlus.BatiRoof
{
    public class WoodenListStory
    {
        public WoodenListStory(String name)
        {
            this.name = name;
        }
        #region Data
        public String name = "";
        public List<WoodenListPart> parts = new List<WoodenListPart>();
        #endregion
    }

    public class WoodenListPart
    { 
        public WoodenListPart(String name, String story)
        {
      
            this.name  = name; 
            this.story = story;
        }
        #region Data
        public String name  = "";
        public String story = "";
        public List<WoodenListMaterial> materials = new List<WoodenListMaterial>();
        #endregion

        /// <summary>
        /// Only the beams are reordered; the order of the materials themselves stays as it is.
        /// </summary>
        public void SortWooden()
        {
            foreach(WoodenListMaterial mat in materials)
            {
                mat.SortWooden();
            }
        }
    }


    public class WoodenListMaterial
    { 
        public WoodenListMaterial(String name)
        {
            this.name = name;
        }
        #region Data
        public String name = "";
        public double sumLen = 0;
        public double sumSur = 0;
        public double sumVol = 0;
        public List<WoodenListBeam> beams = new List<WoodenListBeam>();
        #endregion
        /// <summary>
        /// List.Sort is not stable, so beams whose names differ only by case may end up in any
        /// order.
        /// </summary>
        public void SortWooden()
        {
            WoodenSortCrit criteria = new WoodenSortCrit();
            beams.Sort(criteria);
        }
    }

    

    public class WoodenListBeam
    {
        public WoodenListBeam(String name)
        {
      
            this.name = name;

        }
        #region Data
        public String name = "";
        public String comment = "";
        public int position = 0;
        public int count = 0;
        public double width = 0;
        public double thickness = 0;
        public double length = 0;
        public double totalLen = 0;
        public double surface = 0;
        public double volume = 0;
        internal Brivelin.CyNcStruct.PartsList.TimberPart partObj;
        #endregion
    }
}
