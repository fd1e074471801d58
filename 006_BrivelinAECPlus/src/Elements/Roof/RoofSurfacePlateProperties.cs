using System;
using System.Xml.XPath;

using System.Runtime.Serialization.Formatters.Binary;
using System.Runtime.Serialization;

using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;

#pragma warning disable 1591
namespace Brivelin.AECPlus.Elements.Roof
{
    /// <summary>
    /// Roof-Surface Plate: RoofSurfaceProperties
    /// </summary>
    [Serializable()]
    public class RoofSurfacePlateProperties : RoofSurfaceProperties, ICyDialogPageProvider
    {
        #region Constructors
        
        #region Standard Constructor

        /// <summary>
        /// RoofSurfacePlateProperties constructor
        /// </summary>
        /// <param name="baseObjectType">BaseObjectType</param>
        /// <param name="subType">SubType</param>
        public RoofSurfacePlateProperties(Type baseObjectType, int subType)
            : base(baseObjectType, subType)
        {
        }

        #endregion Standard Constructor

        #region Copy Constructor

        /// <summary>
        /// Copy Constructor:  RoofSurfaceProperties
        /// </summary>
        /// <param name="source">RoofSurfaceProperties</param>
        public RoofSurfacePlateProperties(RoofSurfacePlateProperties source) : base(source)
        {
            // CopyFields holds no copy logic, so only the base class state is copied.
            RoofSurfacePlateProperties.CopyFields(this, source);
        }

        #endregion Copy Constructor

        #region Serialization

        /// <summary>
        /// Serialization ctor
        /// </summary>
        /// <param name="info">SerializationInfo</param>
        /// <param name="context">StreamingContext</param>
        protected RoofSurfacePlateProperties(SerializationInfo info, StreamingContext context) : base(info, context) { }
        #endregion Serialization
        #endregion Constructors
        
        #region Methods

        /// <summary>
        /// Copies this class's own values from source into target. It has none yet, so it does nothing. It
        /// takes the target first and the source second.
        /// </summary>
        private static void CopyFields(RoofSurfacePlateProperties target, RoofSurfacePlateProperties source)
        {
        }

        #region Copy Methods

        /// <summary>
        /// Copy property values to another one
        /// </summary>
        /// <param name="destination">Target-CyDialogData</param>
        public override void CopyValuesTo(CyDialogData destination)
        {
            if (destination == null)
            {
                throw new Brivelin.PrilaZo.BaseArgumentNullException("destination");
            }

            //Equal-check
            if (destination == this)
            {
                return;
            }
            RoofSurfacePlateProperties aRoofDormerSurfaceProperties = destination as RoofSurfacePlateProperties;
            if (aRoofDormerSurfaceProperties == null)
            {
                throw new Brivelin.PrilaZo.BaseArgumentException(Brivelin.CyCore.B.BaseErr.mismatch_TypeOfTarget, "destination");
            }

            //Base
            base.CopyValuesTo(destination);

            RoofSurfacePlateProperties.CopyFields(aRoofDormerSurfaceProperties, this);
        }
        /// <summary>
        /// Copy property values from another one
        /// </summary>
        /// <param name="source">Source-CyDialogData</param>
        public override void CopyValuesFrom(CyDialogData source)
        {
            if (source == null)
            {
                throw new Brivelin.PrilaZo.BaseArgumentNullException("source");
            }
            //Equal-check
            if (source == this)
            {
                return;
            }

            RoofSurfacePlateProperties aRoofDormerSurfaceProperties = source as RoofSurfacePlateProperties;
            if (aRoofDormerSurfaceProperties == null)
            {
                throw new Brivelin.PrilaZo.BaseArgumentException(Brivelin.CyCore.B.BaseErr.mismatch_TypeOfSource, "source");
            }

            //Base
            base.CopyValuesFrom(source);

            // The base values are copied first, then CopyFields copies this class's own values.
            RoofSurfacePlateProperties.CopyFields(this, aRoofDormerSurfaceProperties);
        }
        /// <summary>
        /// Cloning this PropertyObject
        /// </summary>
        /// <returns>New object</returns>
        public override object Clone()
        {
            return new RoofSurfacePlateProperties(this);
        }
        #endregion Copy Methods

        #region Serialization

        /// <summary>
        /// Object data in serializeable form
        /// </summary>
        /// <param name="info">SerializationInfo</param>
        /// <param name="context">StreamingContext</param>
        [System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, Flags = System.Security.Permissions.SecurityPermissionFlag.SerializationFormatter)]
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // No extra fields are written, so the serialization ctor has nothing extra to read.
            base.GetObjectData(info, context);
        }
        #endregion Serialization

        #endregion Methods
   
    }  // End Class       
}        // End Namespace
