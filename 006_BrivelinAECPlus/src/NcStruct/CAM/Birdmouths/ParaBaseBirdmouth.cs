/*
 * Holds the values shared by the birdmouth parameter classes, which copy them into NC node
 * parameters. These are integer flags, a purlin width, and a reference page kind that defaults to
 * RP_GEO. The crossY, crossZ and Length properties have no storage of their own; they read and
 * write the y, z and x components of the inherited locPt point.
 */
namespace Brivelin.AECPlus.NcStruct.CAM.Birdmouths
{
    using Brivelin.CyMath;
    using Brivelin.CyNcStruct;
    using Brivelin.CyNcStruct.CAM;

    public class ParaBaseBirdmouth : CncBasePara
    {
        public int RL;
        public int withDill;
        public int splinterFree;
        public int reliefCut;
        public double purlinWidth;
        public eRefPageTyp refPage = eRefPageTyp.RP_GEO;

        public double crossY
        {
            get
            {
                return this.locPt.y;
            }
            set
            {
                this.locPt.y = value;
            }
        }

        public double crossZ
        {
            get
            {
                return this.locPt.z;
            }
            set
            {
                this.locPt.z = value;
            }
        }

        /// <summary>
        /// Length is locPt.x, so setting Length moves the same point that crossY and crossZ edit.
        /// </summary>
        public double Length
        {
            get
            {
                return this.locPt.x;
            }
            set
            {
                this.locPt.x = value;
            }
        }
    }
}
