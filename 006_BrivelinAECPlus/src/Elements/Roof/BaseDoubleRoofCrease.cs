/*
 * Specializes a roof crease for a double roof layer. Construction, serialization and cloning pass
 * through to BaseRoofCrease, and the overrides make the base crease logic create and look up
 * BaseRoofDoubleSurface and BeamDoubleRafter objects in place of the plain kinds. ClippAxisList
 * adds a strip across the plate as an extra hole, placed from the double-roof ground distance and
 * the pitch, so that axis rays are cut there. It reads the reference edge of the enclosing
 * BaseRoofSection, so the crease is expected to sit under such a section.
 */
using System;
using GarmeZo;
using Brivelin.AECPlus.Elements.Beams;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyNcStruct.Lib3D;
using System.Runtime.Serialization;
using Brivelin.AECPlus.GeoTools;
using Brivelin.PrilaZo;
using Brivelin.CyAEC.Elements.Roof;

namespace Brivelin.AECPlus.Elements.Roof
{
	[Serializable]
	internal class BaseDoubleRoofCrease : BaseRoofCrease
	{
        public BaseDoubleRoofCrease(Document doc, RoofCreaseProperties creaseProps)
            : base(doc, creaseProps)
        {
        }
        // copy constructor
        public BaseDoubleRoofCrease(BaseDoubleRoofCrease src)
            : base((BaseRoofCrease)src)
        {
        }
        // load serialization constructor
        public BaseDoubleRoofCrease(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
        #region ISerializable members
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
        }
        #endregion

        #region IClone members
        public override object Clone()
        {
            // After copying, only objectGuid is replaced, so the clone never carries the source's
            // identity.
            BaseDoubleRoofCrease result = new BaseDoubleRoofCrease(this);
            // we have to reset the GUID, because of _passport.id.guidstr
            result.objectGuid = Guid.NewGuid();
            return result;
        }
        public override object CloneUndo()
        {
            // Unlike Clone, this goes through CloneWithChildren and sets no new objectGuid; the as
            // cast yields null if that call returns another type.
            BaseDoubleRoofCrease result = CloneWithChildren() as BaseDoubleRoofCrease;
            return result;
        }
        #endregion
        /// <summary>
		/// Required Override for splitting the rays of a roof crease in halves
		/// </summary>
		/// <param name="rayX"></param>
		/// <param name="plate"></param>
		internal override RayXYZArray ClippAxisList(RayXYZArray rayX, GarmeZo.GarmeZoSurface plate)
		{
            try
            {
                // Plate holes are copied into a new list so that adding the strip below leaves
                // plate.Holes unchanged; a null Holes simply gives an empty list.
                Poly3List holesX = new Poly3List();
                if (plate.Holes != null)
                {
                    foreach (Poly3 newPoly3 in plate.Holes)
                    {
                        holesX.Add(newPoly3);
                    }
                }

                // If no BaseRoofSection parent is found, the null dereference throws and control
                // drops into the catch.
                double length = (FindParent(typeof(BaseRoofSection)) as BaseRoofSection).SectionProperties.Data.ReferenceEdge.Length;
                // Pitch goes to Math.Cos in radians, stretching the ground distance onto the
                // sloped plate: 1000 at 0.5236 (30°) gives about 1154.7.
                double dist = CreaseProperties.Data.DoubleRoofGroundDistance / Math.Cos(CreaseProperties.Data.Pitch);
                // The rectangle spans the full reference edge length in x and 250 units in y from
                // dist, e.g. y 1154.7 to 1404.7; as a hole it cuts every axis ray crossing it into
                // a lower and an upper part.
                var poly = new Poly3();
                poly.Points.Add(new Vector3(0, dist, 0));
                poly.Points.Add(new Vector3(length, dist, 0));
                poly.Points.Add(new Vector3(length, dist + 250, 0));
                poly.Points.Add(new Vector3(0, dist + 250, 0));
                holesX.Add(poly);
                
                return AxisClipping.ClippAxisList(rayX, (Poly3)plate, holesX);

            }
            catch (Exception e)
            {
                // On any failure the error is logged at debug level and the rays are clipped
                // against the plate alone, with neither the plate holes nor the strip passed.
                Logging.Log(this, Resource.OverriddenDoubleCreaseProperties, e, LoggingType.Debug);
                return AxisClipping.ClippAxisList(rayX, plate);
            }

        }
        
        internal override void CreateOrUpdateRoofSurfaces()
		{
			CreateOrUpdateRoofSurfaces(typeof(BaseRoofDoubleSurface));
		}


        internal override BaseRoofSurface CreateRoofSurface(GarmeZo.GarmeZoSurface plate)
        {
            // Each new double surface starts with RoofMaterial.Unknown as its material.
            return new BaseRoofDoubleSurface(Document, new RoofSurfaceProperties(typeof(BaseRoofDoubleSurface), (int)RoofMaterial.Unknown), plate);
        }

        internal override BeamRafter CreateRafter(Document doc, Matrix34 matrix, double length, BaseNcBeamProperties BeamProps)
        {
            return new BeamDoubleRafter(doc, matrix, length, BeamProps);
        }
        internal override BeamRafter CreateRafter(Document doc, BaseNcBeamProperties BeamProps)
        {
           return  new BeamDoubleRafter(doc, BeamProps);
        }

        internal override Poly3List GetRoofSurfaces()
        {
            // Reads the parent crease's properties, not this crease's own; it throws if Parent is
            // not a BaseRoofCrease.
            return (Parent as BaseRoofCrease).CreaseProperties.Data.GetDoubleSurfaces();
        }

        /// <summary>
        /// Both lookups filter children by the double types, so plain surfaces and rafters are not
        /// returned here.
        /// </summary>
        internal override BaseObjectCollList ChildSurfaceElements(bool recur) { return FindChildren(typeof(BaseRoofDoubleSurface), recur); }
        internal override BaseObjectCollList ChildRafterElements(bool recur, System.Type creaseType) { return FindChildren(typeof(BeamDoubleRafter), recur, creaseType); }
    }
}
