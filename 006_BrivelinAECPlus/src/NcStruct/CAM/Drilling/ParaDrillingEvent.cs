/*
 * Carries the data of a drilling request. It is built either from a page, a global drill axis and
 * a diameter, or from a tie piece and purlin pair plus a diameter.
 */
using System.Windows.Forms;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.CyNcStruct.CAM;
using Brivelin.AECPlus;
using Brivelin.AECPlus.Elements.Beams;
using Infragistics.Win.UltraWinEditors;

namespace Brivelin.AECPlus.NcStruct.CAM.Drilling
{
    public class ParaDrillingEvent : CncParaEvents
    {
        public RayXYZ drillAxisGlobal;
        public NcPage ncPage;
        public double diameter;
        public AECNcNodeElement ele1, ele2;
        public eDrillingPlaceType placeType = eDrillingPlaceType.efree;

        public ParaDrillingEvent(NcPage ncPage, RayXYZ drillAxisGlobal, double diameter)
        {
            this.ncPage = ncPage;
            this.drillAxisGlobal = drillAxisGlobal;
            this.diameter = diameter;
        }

        /// <summary>
        /// This form leaves ncPage and drillAxisGlobal null and sets placeType to
        /// eTiePieceWithPurlin. The other form leaves ele1 and ele2 null and keeps efree.
        /// </summary>
        public ParaDrillingEvent(BeamTiePiece tiePiece, BeamPurlin purlin, double diameter)
        {
            ele1 = tiePiece;
            ele2 = purlin;
            this.diameter = diameter;
            placeType = eDrillingPlaceType.eTiePieceWithPurlin;
        }
    }
}
