using System;
using System.Xml.XPath;

using System.Runtime.Serialization.Formatters.Binary;
using System.Runtime.Serialization;

using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;

#pragma warning disable   1591
namespace Brivelin.AECPlus.Elements.Roof
{
    /// <summary>
    /// ELement: RoofOuterSurfaceProperties
    /// </summary>
    [Serializable()]
    public class RoofOuterSurfaceProperties : RoofSurfacePlateProperties, ICyDialogPageProvider
    {
        #region Constructors
        /// <summary>
        /// RoofOuterSurfaceProperties constructor
        /// </summary>
        /// <param name="baseObjectType">BaseObjectType</param>
        /// <param name="subType">SubType</param>
        public RoofOuterSurfaceProperties(Type baseObjectType, int subType)
            : base(baseObjectType, subType)
        {
        }

        /// <summary>
        /// Copy Constructor
        /// </summary>
        /// <param name="source">RoofOuterSurfaceProperties</param>
        public RoofOuterSurfaceProperties(RoofOuterSurfaceProperties source)
            : base(source)
        {
            // CopyFields is empty, so only the base class state carries over.
            RoofOuterSurfaceProperties.CopyFields(this, source);
        }
        /// <summary>
        /// Serialization ctor
        /// </summary>
        /// <param name="info">SerializationInfo</param>
        /// <param name="context">StreamingContext</param>
        protected RoofOuterSurfaceProperties(SerializationInfo info, StreamingContext context) : base(info, context) { }
        #endregion Constructors

        #region Methods
        /// <summary>
        /// Copies this class's own values from source into target. There are none, so it does nothing. It
        /// takes the target first and the source second.
        /// </summary>
        private static void CopyFields(RoofOuterSurfaceProperties target, RoofOuterSurfaceProperties source)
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

            RoofOuterSurfaceProperties aRoofOuterSurfaceProperties = destination as RoofOuterSurfaceProperties;
            if (aRoofOuterSurfaceProperties == null)
            {
                throw new Brivelin.PrilaZo.BaseArgumentException(Brivelin.CyCore.B.BaseErr.mismatch_TypeOfTarget, "destination");
            }

            //Base
            base.CopyValuesTo(destination);

            RoofOuterSurfaceProperties.CopyFields(aRoofOuterSurfaceProperties, this);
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

            RoofOuterSurfaceProperties aRoofOuterSurfaceProperties = source as RoofOuterSurfaceProperties;
            if (aRoofOuterSurfaceProperties == null)
            {
                throw new Brivelin.PrilaZo.BaseArgumentException(Brivelin.CyCore.B.BaseErr.mismatch_TypeOfSource, "source");
            }

            //Base
            base.CopyValuesFrom(source);

            RoofOuterSurfaceProperties.CopyFields(this, aRoofOuterSurfaceProperties);
        }
        /// <summary>
        /// Cloning this PropertyObject
        /// </summary>
        /// <returns>New object</returns>
        public override object Clone()
        {
            return new RoofOuterSurfaceProperties(this);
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
            // Adds no fields to what the base class writes.
            base.GetObjectData(info, context);
        }
        #endregion Serialization
        #endregion Methods

    }  // End Class       
}        // End Namespace
