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
    /// ELement: RoofLivingSurfaceProperties
    /// </summary>
    [Serializable()]
    public class RoofLivingSurfaceProperties : RoofSurfacePlateProperties, ICyDialogPageProvider
    {
        #region Constructors
        
        #region Standard Constructor

        /// <summary>
        /// RoofLivingSurfaceProperties constructor
        /// </summary>
        /// <param name="baseObjectType">BaseObjectType</param>
        /// <param name="subType">SubType</param>
        public RoofLivingSurfaceProperties(Type baseObjectType, int subType)
            : base(baseObjectType, subType)
        {
        }

        #endregion Standard Constructor

        #region Copy Constructor

        /// <summary>
        /// Copy Constructor:  RoofSurfaceProperties
        /// </summary>
        /// <param name="source">RoofSurfaceProperties</param>
        public RoofLivingSurfaceProperties(RoofLivingSurfaceProperties source) : base(source)
        {
            // CopyFields is empty, so the copy keeps only the state of the base classes.
            RoofLivingSurfaceProperties.CopyFields(this, source);
        }

        #endregion Copy Constructor

        #region Serialization

        /// <summary>
        /// Serialization ctor
        /// </summary>
        /// <param name="info">SerializationInfo</param>
        /// <param name="context">StreamingContext</param>
        protected RoofLivingSurfaceProperties(SerializationInfo info, StreamingContext context) : base(info, context) { }

        #endregion Serialization

        #endregion Constructors

        #region Methods

        /// <summary>
        /// Copies this class's own values from source into target. There are none, so it does nothing. It
        /// takes the target first and the source second.
        /// </summary>
        private static void CopyFields(RoofLivingSurfaceProperties target, RoofLivingSurfaceProperties source)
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

            RoofLivingSurfaceProperties aRoofLivingSurfaceProperties = destination as RoofLivingSurfaceProperties;
            if (aRoofLivingSurfaceProperties == null)
            {
                throw new Brivelin.PrilaZo.BaseArgumentException(Brivelin.CyCore.B.BaseErr.mismatch_TypeOfTarget, "destination");
            }

            //Base
            base.CopyValuesTo(destination);

            RoofLivingSurfaceProperties.CopyFields(aRoofLivingSurfaceProperties, this);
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

            RoofLivingSurfaceProperties aRoofLivingSurfaceProperties = source as RoofLivingSurfaceProperties;
            if (aRoofLivingSurfaceProperties == null)
            {
                throw new Brivelin.PrilaZo.BaseArgumentException(Brivelin.CyCore.B.BaseErr.mismatch_TypeOfSource, "source");
            }

            //Base
            base.CopyValuesFrom(source);

            // Runs after the base copy, so values set at this level take priority.
            RoofLivingSurfaceProperties.CopyFields(this, aRoofLivingSurfaceProperties);
        }
        /// <summary>
        /// Cloning this PropertyObject
        /// </summary>
        /// <returns>New object</returns>
        public override object Clone()
        {
            return new RoofLivingSurfaceProperties(this);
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
            // Adds no fields, so the serialization ctor only needs the base class's data.
            base.GetObjectData(info, context);
        }
        #endregion Serialization

        #endregion Methods
   
    }  // End Class       
}        // End Namespace
