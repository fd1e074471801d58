/*
 * Data holders for the roof edge list and its export. CommonValues carries a name, a story name
 * and eight length totals that start at zero and are only ever added to. RoofValues adds the
 * dormers that belong to one roof, and DormerValues adds nothing of its own. ExportListEntry
 * groups a name, story, active flag, text and three untyped lists.
 */
using System;
using System.Collections;
using System.Collections.Generic;

namespace Brivelin.AECPlus.BatiRoof
{
	public class CommonValues
    {
        public CommonValues( String name,String story)
        {
            this.name = name;
            this.storyName = story;
        }
        public String name = "";
        public String storyName = "";
        /// <summary>
        /// FindLengths adds each standard eave edge to vergeRight when it rises toward P2 by at
        /// least 1e-08, otherwise to vergeLeft.
        /// </summary>
        public double vergeLeft = 0.0;
        public double vergeRight = 0.0;
        public double eaves = 0.0;
        public double ridge = 0.0;
        public double halfRidge = 0.0;
        public double angle = 0.0;
        public double valley = 0.0;
        public double hole = 0.0;
    }

    public class RoofValues : CommonValues
    {
        public RoofValues(String name,String story) : base( name, story)
        {
        }
        /// <summary>
        /// The preview lists each dormer as its own row, directly after the row of this roof.
        /// </summary>
        public List<DormerValues> dormers = new List<DormerValues>();

    }

    public class DormerValues : CommonValues
    {
        public DormerValues(String name,String story):base( name, story)
        {
        }
    }

    internal class ExportListEntry
    {
        public ExportListEntry(String name, String story, bool active)
        {
            this.name = name;
            this.story = story;
            this.active = active;
        }
        public bool active;
        public ArrayList firstList;
        public ArrayList secondList;
        public ArrayList thirdList;
        public String name = "";
        public String text = "";
        public String story = "";
    }

}
