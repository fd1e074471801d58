/*
 * Base parameters for log joinery processes: a reference page that starts as the front, plus
 * Length, crossY and crossZ, which read and write the inherited locPt x, y and z.
 */
using Brivelin.CyCore;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;

namespace Brivelin.AECPlus.NcStruct.CAM.LogJoinery
{
    public class ParaBaseLogJoinery : CncBasePara
    {
        public eRefPageTyp refPage = eRefPageTyp.eFront;

        public ParaBaseLogJoinery() : base() 
        {      
        }


        public double Length
        {
            set { this.locPt.x = value; }
            get { return this.locPt.x; }
        }
         
        public double crossY
        {
            set { this.locPt.y = value; }
            get { return this.locPt.y; }
        }

        public double crossZ { 
            set { this.locPt.z = value; }
            get { return this.locPt.z; }
        }

    }
}
