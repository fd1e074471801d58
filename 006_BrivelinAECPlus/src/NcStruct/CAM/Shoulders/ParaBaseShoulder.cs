/*
 * Holds the parameters shared by the shoulder builders, with defaults for side, reference page,
 * two depths, an angle, and the splinter-free and mortise-tenon flags. Length, crossY and crossZ
 * map onto the inherited location point's x, y and z.
 */
using Brivelin.CyCore;
using Brivelin.CyMath;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;

namespace Brivelin.AECPlus.NcStruct.CAM.Shoulders
{
    public class ParaBaseShoulder : CncBasePara
    {
        // Cubic Parameters
        public int RL;
        public eRefPageTyp refPage = eRefPageTyp.Plan_XZ;
        public double dDepth1 = 0.04;
        public double dDepth2 = 0.04;
        public double dAngle = 30.0;
        public int splinterFree;
        /// <summary>
        /// The girt shoulder builder tests this against exactly 1; any other value leaves out the
        /// tenon solid.
        /// </summary>
        public int iMorTen;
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
        public ParaBaseShoulder()
            : base()
        {

        }
    }
}
