/*
 * Rectangle-named area cursor that takes a tool and inherits all of its drawing from Cursor3dArea.
 */
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;
using Brivelin.CyAEC.Elements;

namespace DortaRo.Elements.SlabElements
{
    public class Cursor3dAreaRect : Cursor3dArea
    {
        public Cursor3dAreaRect(Tool tool) : base(tool) { }
    }
}
