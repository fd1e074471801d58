/*
 * Extends the shared roof-part properties with a roof opening's input polygon, carried through
 * serialization under the key "inputPoly", through cloning and through dialog value exchange. The
 * copy constructor, CopyValuesTo and CopyValuesFrom all route the polygon through ExecuteCopy.
 * That gives the destination a clone of the source polygon, or null when the source has none.
 * Reading defaults fills the materials only when the list is empty.
 */
namespace Brivelin.AECPlus.Elements.Roof
{
    #region Using Directives

    using System;
    using System.Diagnostics;
    using System.Runtime.Serialization;

    using Brivelin.MeltaBex;
    using Brivelin.MeltaBex.Public;
    using Brivelin.CyMath;
    using Brivelin.CyMath.Geo3D;
    using Brivelin.CyMath.Collections;
    using Brivelin.CySolid;
    using Brivelin.CyCore;
    using Brivelin.CyCore.V2D;
    using Brivelin.CyGUI.Base;
    using Brivelin.CyCore.Text;
	using Brivelin.PrilaZo;
    using Brivelin.AECPlus.Elements.Roof;
    using Brivelin.CyAEC;
    using Brivelin.CyAEC.Elements;
    using Brivelin.AECPlus.Elements.Common;

    #endregion
    [Serializable]
    public class RoofOpeningProperties : AECRoofPartialProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider
    {
        #region Fields
        #region Methodische Fundamente
        private Poly3 inputPoly;
        #endregion

        #endregion

        #region Constructors

        /// <summary>
        /// Passes RoofOpening as the element type to the base. The polygon starts out null.
        /// </summary>
        public RoofOpeningProperties()
            : base(typeof(RoofOpening), 0, false)
        {
        }

        public RoofOpeningProperties(RoofOpeningProperties source)
            : base(source)
        {
            ExecuteCopy(this, source);
        }

#endregion

#region Serialization

        protected RoofOpeningProperties(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            // Must use the same key that GetObjectData writes, or saved polygons will not load.
            inputPoly = (Poly3)info.GetValue("inputPoly", typeof(Poly3));
        }

        public override void GetObjectData( SerializationInfo info,
                                            StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("inputPoly", inputPoly);
        }
#endregion

#region Methods

        /// <summary>
        /// The destination polygon is set to null first, so copying from a source without a polygon
        /// clears the destination's polygon.
        /// </summary>
        private static void ExecuteCopy(RoofOpeningProperties dest , RoofOpeningProperties source)
        {
            dest.inputPoly = null;
            if (source.inputPoly != null)
            {
                dest.inputPoly = source.inputPoly.Clone() as Poly3;
            }
        }

        /// <summary>
        /// A null destination throws and copying to itself does nothing. Base values are copied
        /// before the polygon is cloned across.
        /// </summary>
        public override void CopyValuesTo(CyDialogData destination)
        {
            if (destination == null)
            {
                throw new BaseArgumentNullException("destination::CopyValuesTo");
            }

            if (destination == this)
            {
                return;
            }

            // A destination of a different type yields null and is rejected by the null check.
            RoofOpeningProperties castedDest = destination as RoofOpeningProperties;

            if (castedDest == null)
            {
                throw new BaseArgumentException("Wrong type", "destination::CopyValuesTo");
            }

            base.CopyValuesTo(destination);

            ExecuteCopy(castedDest, this);
        }

        /// <summary>
        /// Mirrors CopyValuesTo: null throws, itself is a no-op and a wrong type throws. Base
        /// values are copied first, then the polygon.
        /// </summary>
        public override void CopyValuesFrom(CyDialogData source)
        {
            if (source == null)
            {
                throw new BaseArgumentNullException("source::CopyValuesFrom");
            }

            if (source == this)
            {
                return;
            }

            RoofOpeningProperties castedSrc = source as RoofOpeningProperties;

            if (castedSrc == null)
            {
                throw new BaseArgumentException("Wrong type", "source::CopyValuesFrom");
            }

            base.CopyValuesFrom(source);

            ExecuteCopy(this, castedSrc);

        }

        /// <summary>
        /// Adds no pages itself; it fires the adding event and then the added event with the same
        /// arguments. Returns true after both have fired, or logs the exception and returns false
        /// if either throws.
        /// </summary>
        public bool AddDialogPages(CyDialogPageArgs args)
        {
            try
            {

                bool result = true;

                AddDialogPagesEventArgs addPageEvent = new AddDialogPagesEventArgs(args);
                FireAddingDialogPages(addPageEvent);
                FireAddedDialogPages(addPageEvent);
                return result;
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Error);
            }

            return false;
        }

        /// <summary>
        /// A missing config category makes the result false but does not skip the base read or the
        /// material step. Default materials are created only when the list is empty, so existing
        /// ones are kept.
        /// </summary>
        public override bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            base.ReadDefaults(eventArgs);

            bool result = true;

            if (eventArgs.ConfigCategory == null)
            {
                result = false;
            }

            if (materials.Count == 0)
            {
                CreateDefaultMaterials();
            }

            return result;
        }

        /// <summary>
        /// Always calls the base write; the result is false only when no config category is
        /// supplied.
        /// </summary>
        public override bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            base.WriteDefaults(eventArgs);

            bool result = true;

            if (eventArgs.ConfigCategory == null)
            {
                result = false;
            }

            return result;
        }

        /// <summary>
        /// Goes through the copy constructor, so the clone gets its own copy of the polygon via
        /// ExecuteCopy.
        /// </summary>
        public override object Clone()
        {
            return new RoofOpeningProperties(this);
        }

#endregion
        #region Properties

        /// <summary>
        /// The setter stores the given polygon as is without cloning it;
        /// RoofOpening.CreateAndInsert passes in a clone.
        /// </summary>
        public Poly3 InputPolygon
        {
            get
            {
                return inputPoly;
            }
            set
            {
                inputPoly = value;
            }
        }

        #endregion Values 

    }
}
