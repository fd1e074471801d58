/*
 * Holds the settings shared by the dovetail builders: reference face, RL, width, cone, depth and
 * dTenLength defaults. Length, crossY and crossZ read and write the x, y and z of locPt. The
 * dDepth default of 0.028 matches the fallback the builders apply when depth is zero.
 */
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;

namespace Brivelin.AECPlus.NcStruct.CAM.Dovetail
{
    public class ParaBaseDovetail : CncBasePara
    {
        // Fields
        public eRefPageTyp refPage = eRefPageTyp.Face;
        public int RL;
        public double dWidth = 0.03;
        public double dCone = 10.0;
        public double dDepth = 0.028;
        public double dTenLength = 0.08;

        // Properties
        public double Length
        {
            get { return locPt.x; }
            set { locPt.x = value; }
        }

        public double crossY
        {
            get { return locPt.y; }
            set { locPt.y = value; }
        }

        public double crossZ
        {
            get { return locPt.z; }
            set { locPt.z = value; }
        }
    }
}
