using System;
using System.Linq;
using Infragistics.Win.UltraWinEditors;
using Brivelin.CyAEC;
using Brivelin.CyCore;
using Brivelin.CyMath;
using Brivelin.CyNcStruct;
using Brivelin.CySolid;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Collections;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.MeltaBex;

namespace Brivelin.CyAEC.Elements.Energy.Enev
{
	/// <summary>
	/// Zone defination element manage data of the defined ZoneElements
	/// </summary>
    [Serializable]
    public class ZoneDefinitionElement : AECElement, System.Runtime.Serialization.ISerializable, ICloneable
    {
		///	<summary>
		///	Default constructor with doc, which is the document that it will be added in, properties.
		///	</summary>
		public ZoneDefinitionElement(Document doc, ZoneDefinitionProperties properties):base(doc)
		{
			// The index returned by Add is not used; the element looks its properties up by type
			// later.
			int i=objectProps.Add(properties);
		}
		
		/// <summary>
        /// Initializes a new instance of the ZoneDefinitionElement class from another one.
		/// </summary>
		/// <param name="source">A copy of source will be created.</param>
        public ZoneDefinitionElement(ZoneDefinitionElement source)
            : base(source)
        {
        }

		/// <summary>
		/// Deserialization constructor.
		/// </summary>
		/// <param name="info">serialization information</param>
		/// <param name="context">streaming context</param>
        protected ZoneDefinitionElement(
            System.Runtime.Serialization.SerializationInfo info,
            System.Runtime.Serialization.StreamingContext context)
            : base(info, context)
        {
        }

        /// <summary>
        /// Clone a new instance.
        /// </summary>
        /// <returns>A copy of this element with a new object guid</returns>
        public override object Clone()
        {
            // Clone makes a separate element with its own object guid, while CloneUndo keeps the
            // guid for undo.
            return new ZoneDefinitionElement(this) { objectGuid = Guid.NewGuid() };
        }

        /// <summary>
        /// Called on applied data
        /// </summary>
		/// <param name="eventArgs">AppliedDataEventArgs object for Transaction</param>
		protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
		{
			base.OnAppliedData(eventArgs);
		}

		/// <summary>
		/// Deep copy, called with undo manager. 
		/// </summary>
		/// <returns>A copy of this element</returns>
        public override object CloneUndo()
        {
            // Keeps the object guid so the undo manager can match the copy with the original.
            return new ZoneDefinitionElement(this);
        }

		/// <summary>
		/// Get data for serialization
		/// </summary>
		/// <param name="info">serialization information</param>
		/// <param name="context">streaming context</param>
        public override void GetObjectData(System.Runtime.Serialization.SerializationInfo info,
            System.Runtime.Serialization.StreamingContext context)
        {
            base.GetObjectData(info, context);
        }

        /// <summary>
        /// create 2d representatin for this EnevProject
        /// </summary>
        /// <param name="viewMan">view man</param>
        public override void Insert2DRep(ViewMan2D viewMan)
        {
            base.Insert2DRep(viewMan);
        }

        /// <summary>
        /// create 3d representatin for this EnevProject
        /// </summary>
        /// <param name="viewMan">view man</param>
        public override void Insert3DRep(ViewMan3D viewMan)
        {
        }

        /// <summary>
        /// Get ZoneDefination properties.
        /// </summary>
        public ZoneDefinitionProperties ZoneProperties
        {
            // Returns null when no ZoneDefinitionProperties is attached to this element.
            get { return base.Properties.GetTypedObject(typeof(ZoneDefinitionProperties)) as ZoneDefinitionProperties; }
        }

        /// <summary>
		/// Get acive document's defined properties.
		/// </summary>
        /// <returns>The zone definition properties of the active document</returns>
        public static ZoneDefinitionProperties DocumentGetZoneDefinationProperties()
        {
            // Uses the active document, so the result changes when the user switches documents.
            return DocumentGetZoneDefinationProperties(Application.ActiveDocument);
        }

        /// <summary>
        /// Get standard ZoneDefination properties.
        /// </summary>
        /// <returns>The standard zone definition properties</returns>
        public static ZoneDefinitionProperties StandardGetZoneDefinationProperties()
        {
            // Looks up the standard properties for subtype 0; if none are registered a new
            // instance is made each call and not stored.
            ZoneDefinitionProperties p = 
				Application.BaseProps.FindBaseProperties(typeof(ZoneDefinitionElement), 0) as ZoneDefinitionProperties;
            if (p == null)
            {
                p = new ZoneDefinitionProperties(typeof(ZoneDefinitionElement), 0);
            }
			// When validation reports a redevelopment, the existing zone elements are deleted
			// before the properties are returned.
			if (p.ValidateAndIsRedevelop())
			{
				ZoneElement.DeleteZoneElements();
			}
            return p;
        }

        /// <summary>
		/// Get defined properties of ZoneDefination in given document.
		/// </summary>
        /// <param name="doc">Document to search in</param>
        /// <returns>The zone definition properties of the document, or null</returns>
        public static ZoneDefinitionProperties DocumentGetZoneDefinationProperties(Document doc)
        {
            // Any exception, including a null doc, is logged and null is returned.
            try
            {
                ZoneDefinitionElement definationElement     = null;
                ZoneDefinitionProperties properties         = null;
                
				// Only the first element found of this type is used.
				definationElement	=doc.FindBaseObjectByType(typeof(ZoneDefinitionElement)) as ZoneDefinitionElement;
                if (definationElement != null)
                {
                    properties = definationElement.Properties.GetTypedObject(typeof(ZoneDefinitionProperties)) as ZoneDefinitionProperties;
                }
				// Validation, and the possible deletion of zone elements, runs on every lookup,
				// not only on the first one.
				if(properties != null && properties.ValidateAndIsRedevelop())
				{
					ZoneElement.DeleteZoneElements();
				}
				return properties;
            }
            catch (Exception ex)
            {
                // No object is passed to the log because this method is static.
                Logging.Log(null, ex.StackTrace, LoggingType.Fatal);
                return null;
            }
        }
    }
}
