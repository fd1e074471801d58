/*
 * Holds the shared inputs of the drilling operations: the reference face, the depth and the drill
 * diameter, plus three properties that read and write the x, y and z of the inherited locPt
 * position.
 */
using System.Windows.Forms;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.AECPlus;

namespace Brivelin.AECPlus.NcStruct.CAM.Drilling
{
    public class ParaBaseDrilling : CncBasePara
    {
        public eRefPageTyp refPage = eRefPageTyp.eFront;
        public double dDepth=0.1, dDrillDia=0.010;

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
