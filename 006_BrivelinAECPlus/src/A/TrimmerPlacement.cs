/*
 * Extends a rafter placement with the element a trimmer is placed against. That element comes
 * either from the tag of an opening surface or from a given chimney, crease and optional joint.
 */
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.Roof;

using Brivelin.CyMath;
using GarmeZo;
using Brivelin.AECPlus.Elements.Beams;
using Brivelin.AECPlus.Elements.Roof;
namespace A
{
    class TrimmerPlacement : RafterPlacement
    {
        public AECElement TargetElement = null;
        public GarmeZoSurface TrimmerSurface = null;
        public eTrimmerLocation Location;
        public BeamTrimmerJoint Joint;
        public int JointIndex = -1;

        /// <summary>
        /// The surface must be a C1Poly3W, because the casts below throw InvalidCastException for
        /// any other GarmeZoSurface.
        /// </summary>
        public TrimmerPlacement(eTrimmerLocation location, GarmeZoSurface surface)
        {
            Location = location;
            TrimmerSurface = surface;

            // A surface tagged with ChimneyOpeningTag takes its target element from that wrapper; otherwise the
            // tag itself is used, or null when it is not an element.
            if (((C1Poly3W)surface).Tag is ChimneyOpeningTag)
            {
                TargetElement = ((ChimneyOpeningTag)((C1Poly3W)surface).Tag).Chimney;
            }
            else
            {
                TargetElement = ((C1Poly3W)surface).Tag as AECElement;
            }
        }

        /// <summary>
        /// Crease is the inherited RafterPlacement field. TrimmerSurface stays null on this path.
        /// </summary>
        public TrimmerPlacement(eTrimmerLocation location, BaseRoofCrease crease, BaseChimney chimney)
        {
            Location = location;
            Crease = crease;
            TargetElement = chimney;
        }

        /// <summary>
        /// JointIndex stays -1 when the three-argument constructor is used on its own.
        /// </summary>
        public TrimmerPlacement(eTrimmerLocation location, BaseRoofCrease crease, BaseChimney chimney, BeamTrimmerJoint joint, int jointIndex) : this(location, crease, chimney)
        {
            Joint = joint;
            JointIndex = jointIndex;
        }

        /// <summary>
        /// Returns the same value as TargetElement.
        /// </summary>
        public AECElement Element
        {
            get
            {
                try
                {
                    return TargetElement;
                }
                catch
                {
                    return null;
                }
            }
        }
    }
}
