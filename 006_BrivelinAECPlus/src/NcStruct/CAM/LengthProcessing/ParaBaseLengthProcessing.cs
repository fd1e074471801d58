/*
 * Holds the defaults for length processing parameters: RL, depth 0.1 and processing length 1. It
 * maps Length, crossY and crossZ onto the inherited locPt coordinates without storage of their
 * own.
 */
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyNcStruct.Solids;
using Brivelin.AECPlus.NcStruct.Solids;

namespace Brivelin.AECPlus.NcStruct.CAM.LengthProcessing
{
    public class ParaBaseLengthProcessing : CncBasePara
    {
        public int RL;
        public double dDepth = 0.1;
        public double dProcessingLength = 1;
        public ParaBaseLengthProcessing()
        {
        }
        #region AEC Length, Cross cut default properties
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
        /// <summary>
        /// Writing crossZ = 0.2 sets locPt.z to 0.2, and reading returns locPt's current z value.
        /// </summary>
        public double crossZ
        {
            get { return this.locPt.z; }
            set { this.locPt.z = value; }
        }
        #endregion
    }
}
