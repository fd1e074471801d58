/*
 * Defines two concrete roof surface plates, a living surface and an outer surface, which differ
 * only in the material they report and the properties type they expose. Both hand construction and
 * serialization straight to BaseRoofSurfacePlate. Both clone through their copy constructor, with
 * Clone also giving the copy a new objectGuid while CloneUndo does not. Each typed properties
 * getter looks its object up in objectProps by type.
 */
using System;
using GarmeZo;
using Brivelin.AECPlus.GeoTools;
using Brivelin.CyAEC.Elements;
using Brivelin.AECPlus.Elements.Panels;
using Brivelin.CyAEC.Elements.Roof;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath.Geo3D;
using System.Runtime.Serialization;
using Brivelin.CyMath;

namespace Brivelin.AECPlus.Elements.Roof
{
    /// <summary>
    /// RoofLivingSurface.cs
    /// Roof Surface implementation
    /// </summary>
    [Serializable]
    public class BaseRoofLivingSurface : BaseRoofSurfacePlate, IAECTreeElement, ICustomTaskProvider
	{
        /// <summary>
        /// The living-surface properties reach the base as RoofSurfacePlateProperties;
        /// LivingSurfaceProperties later reads them back out of objectProps by type.
        /// </summary>
        public BaseRoofLivingSurface(Document doc, RoofLivingSurfaceProperties props, GarmeZo.GarmeZoSurface surPoly) : base(doc, (RoofSurfacePlateProperties)props, surPoly) {

        }
        // copy constructor
        public BaseRoofLivingSurface(BaseRoofLivingSurface src) : base((BaseRoofSurfacePlate)src)
        {
        }
        // load serialization constructor
        public BaseRoofLivingSurface(SerializationInfo info, StreamingContext context) : base(info, context)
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
            // The copy gets a fresh objectGuid so it is a distinct object from its source.
            BaseRoofLivingSurface result = new BaseRoofLivingSurface(this);
            // we have to reset the GUID, because of _passport.id.guidstr
            result.objectGuid = Guid.NewGuid();
            return result;
        }
        public override object CloneUndo()
        {
            // Keeps objectGuid as the copy constructor leaves it and, unlike the double crease,
            // does not go through CloneWithChildren.
            BaseRoofLivingSurface result = new BaseRoofLivingSurface(this);
            return result;
        }
        #endregion

        #region IAECTreeElement membersAEC
        public override RoofMaterial MatrialID
        {
            // The material is fixed by the class, not read from the properties.
            get { return RoofMaterial.LivingSurface; }
        }
        #endregion

        #region others
        public RoofLivingSurfaceProperties LivingSurfaceProperties
        {
            get
            {
                // The as cast returns null when objectProps holds no RoofLivingSurfaceProperties,
                // so callers must check before use.
                return objectProps.GetTypedObject(typeof(RoofLivingSurfaceProperties)) as RoofLivingSurfaceProperties;
            }
        }
        #endregion
    }

    #region RoofSurfaces
    /// <summary>
    /// RoofOuterSurface.cs
    /// Roof Surface implementation
    /// </summary>
    [Serializable]
	public class BaseRoofOuterSurface : BaseRoofSurfacePlate, IAECTreeElement, ICustomTaskProvider
	{

		/// <summary>
		/// The outer-surface properties reach the base as RoofSurfacePlateProperties and are read
		/// back by type in OuterSurfaceProperties.
		/// </summary>
		public BaseRoofOuterSurface(Document doc, RoofOuterSurfaceProperties props, GarmeZo.GarmeZoSurface surPoly) :base(doc, (RoofSurfacePlateProperties) props, surPoly) {
			
		}
		// copy constructor
		public BaseRoofOuterSurface(BaseRoofOuterSurface src) : base ((BaseRoofSurfacePlate)src)
		{
		}
		// load serialization constructor
		public BaseRoofOuterSurface(SerializationInfo info, StreamingContext context) : base(info, context)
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
            // The copy gets a fresh objectGuid, the only field changed after copying.
            BaseRoofOuterSurface result = new BaseRoofOuterSurface(this);
            // we have to reset the GUID, because of _passport.id.guidstr
            result.objectGuid = Guid.NewGuid();
            return result;
		}
		public override object CloneUndo()
		{
            // No new objectGuid here, matching the living surface's undo copy.
            BaseRoofOuterSurface result = new BaseRoofOuterSurface(this);
            return result;
		}
		#endregion

		#region IAECTreeElement membersAEC
		public override RoofMaterial MatrialID
		{
			// The material is fixed by the class, whatever the properties hold.
			get { return RoofMaterial.OuterSurface; }
		}
		#endregion



        public RoofOuterSurfaceProperties OuterSurfaceProperties
        {
            get
            {
                // The getter returns null if the stored object is not a
                // RoofOuterSurfaceProperties.
                return objectProps.GetTypedObject(typeof(RoofOuterSurfaceProperties)) as RoofOuterSurfaceProperties;
            }
        }
    }
    #endregion
}
