/*
 * Holds the defaults shared by the house and lap joint parameter classes, which copy these fields
 * into a node's parameters, and maps Length, crossY and crossZ onto the inherited locPt
 * coordinates.
 */
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyNcStruct.Solids;

namespace Brivelin.AECPlus.NcStruct.CAM.HouseLapJoints
{
    public class ParaBaseHouseLapJoints : CncBasePara
    {
        public double dWidth = 0.03;
        public double dDepth = 0.04;
        public double dHouseLength = 0.08;
        public int RL;
        public eRefPageTyp refPage = eRefPageTyp.BeamY_Z;
        public int splinterFree = 0;

        public ParaBaseHouseLapJoints()
        {
        }
        #region AEC Length, Cross cut default properties
        /// <summary>
        /// Has no storage of its own: setting Length to 2.5 writes 2.5 into locPt.x, and reading
        /// returns whatever locPt.x holds.
        /// </summary>
        public double Length
        {
            get { return this.locPt.x; }
            set { this.locPt.x = value; }
        }
        public double crossY
        {
            get { return this.locPt.y; }
            set { this.locPt.y = value; }
        }
        public double crossZ
        {
            get { return this.locPt.z; }
            set { this.locPt.z = value; }
        }
        #endregion
    }
}
