using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyNcStruct.Solids;
using Brivelin.AECPlus.NcStruct.Solids;

namespace Brivelin.AECPlus.NcStruct.CAM.Profile
{
    /// <summary>
    /// Shared fields for the concave and convex profiles. Defaults: depth 0.02, half width 0.03,
    /// radius 0.1.
    /// </summary>
    public class ParaBaseProfile:CncBasePara
    {
        /// <summary>
        /// Parameter refPage.
        /// </summary>
        public eRefPageTyp refPage = eRefPageTyp.eFirstPlane;
        /// <summary>
        /// Parameter RL.
        /// </summary>
        public int RL;
        /// <summary>
        /// Vector3d Length: x, .
        /// </summary>
        public double Length
        {
            // Length, crossY and crossZ are not stored on their own. They read and write locPt.x,
            // y and z, so setting one moves the location point.
            get { return this.locPt.x; }
            set { this.locPt.x = value; }
        }
        /// <summary>
        /// Vector3d crossY: y .
        /// </summary>
        public double crossY
        {
            get { return this.locPt.y; }
            set { this.locPt.y = value; }
        }
        /// <summary>
        /// Vector3d crossZ : z.
        /// </summary>
        public double crossZ
        {
            get { return this.locPt.z; }
            set { this.locPt.z = value; }
        }
       
        /// <summary>
        /// Parameter dDepth.
        /// </summary>
        public double dDepth=0.02;
        /// <summary>
        ///  Parameter dBackCut.
        /// </summary>
        public double dBackCut=0.03;
        /// <summary>
        ///  Parameter dRadius.
        /// </summary>
        public double dRadius=0.1;
    }
}
