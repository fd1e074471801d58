/*
 * Plain, mutable settings for a 2D color bar, each with a default: whether iso lines get
 * lettering, element numbers, the iso text height, a position, a size and the iso step distance.
 */
using Brivelin.CyGUI.Base;

using Brivelin.CyAEC;
using Brivelin.CyAEC.Elements;
using Brivelin.CyCore;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;

using Brivelin.PrilaZo;


namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.ColorBar
{
    public class V2DColorBarProperties
    {
        public bool drawIsoWithLettering = true;
        public double drawIsoTextHeight = 0.01; 
        public bool drawEleNum = true;

        public Vector2 pos = new Vector2();
        public Vector2 size = new Vector2();

        public double isoStepDistance = 0.2;
    }
}
