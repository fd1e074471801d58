/*
 * Carries the input for placing a birdmouth: the element that receives it, plus either supporting
 * elements or supporting planes. Each of the three constructors sets placeType to match the inputs
 * it fills. This lets placeType tell a consumer which fields were supplied. Fields a constructor
 * does not touch are left unassigned. All three constructors store the marking flag.
 */
namespace Brivelin.AECPlus.NcStruct.CAM.Birdmouths
{
    using Brivelin.AECPlus.Elements.Beams;
    using Brivelin.CyMath;
    using Brivelin.CyNcStruct.CAM;

    public class ParaBirdmouthEvent : CncParaEvents
    {
        public AECNcNodeElement birdMouthElement;
        public AECNcNodeElement supportingElement1;
        public AECNcNodeElement supportingElement2;
        public PlanePN suppPlane1;
        public PlanePN suppPlane2;
        public PlanePN suppPlane3;
        public bool withMarkingOnSupportingElement;
        public eBirdmouthPlaceType placeType;

        /// <summary>
        /// With one supporting element, placement is eAutomatic. supportingElement2 and the three
        /// planes stay unassigned.
        /// </summary>
        public ParaBirdmouthEvent(AECNcNodeElement birdEle, AECNcNodeElement suppEle, bool withMarking)
        {
            this.placeType = eBirdmouthPlaceType.eAutomatic;
            this.birdMouthElement = birdEle;
            this.supportingElement1 = suppEle;
            this.withMarkingOnSupportingElement = withMarking;
        }

        /// <summary>
        /// Two supporting elements select eHipValleyRafterToPurlin.
        /// </summary>
        public ParaBirdmouthEvent(AECNcNodeElement birdEle, AECNcNodeElement suppEle1, AECNcNodeElement suppEle2, bool withMarking)
        {
            this.placeType = eBirdmouthPlaceType.eHipValleyRafterToPurlin;
            this.birdMouthElement = birdEle;
            this.supportingElement1 = suppEle1;
            this.supportingElement2 = suppEle2;
            this.withMarkingOnSupportingElement = withMarking;
        }

        /// <summary>
        /// Three planes, and no elements, select eSupportingPlanes. Both supporting element fields
        /// stay unassigned.
        /// </summary>
        public ParaBirdmouthEvent(AECNcNodeElement birdEle, PlanePN suppPlane1, PlanePN suppPlane2, PlanePN suppPlane3, bool withMarking)
        {
            this.placeType = eBirdmouthPlaceType.eSupportingPlanes;
            this.birdMouthElement = birdEle;
            this.suppPlane1 = suppPlane1;
            this.suppPlane2 = suppPlane2;
            this.suppPlane3 = suppPlane3;
            this.withMarkingOnSupportingElement = withMarking;
        }
    }
}
