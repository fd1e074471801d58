/*
 * Holds the parameters shared by the scarf builders, with defaults for side, reference page,
 * depth, lap length, splinter-free flag and drill diameter. Length, crossY and crossZ read and
 * write the x, y and z of the inherited location point, so setting them moves that point directly.
 */
using Brivelin.CyCore;
using Brivelin.CyMath;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;

namespace Brivelin.AECPlus.NcStruct.CAM.ScarfJointSimpleScarf
{
    public class ParaBaseScarf : CncBasePara
    {
        public int RL;
        public eRefPageTyp refPage = eRefPageTyp.Plan_XZ;
        public double dDepth = 0.04;
        public double dLapLength = 0.3;
        public int splinterFree;
        public double dDrillDia = 0.01;
        public double Length
        {
            get
            {
                return locPt.x;
            }
            set
            {
                locPt.x = value;
            }
        }
        public double crossY
        {
            get
            {
                return locPt.y;
            }
            set
            {
                locPt.y = value;
            }
        }
        public double crossZ
        {
            get
            {
                return locPt.z;
            }
            set
            {
                locPt.z = value;
            }
        }
        public ParaBaseScarf()
            : base()
        {

        }
    }
}
