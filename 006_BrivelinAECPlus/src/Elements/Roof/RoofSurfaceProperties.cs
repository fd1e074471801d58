/*
 * Holds the dialog data of a roof surface element, shown in single page mode, plus a reference to
 * the roof shape it belongs to. That reference only travels between instances through CopyFields.
 * The serialization constructor and GetObjectData add nothing beyond the base data, so a
 * deserialized instance has no parent roof reference. No setter is shown, so the reference stays
 * null unless it is copied from another instance.
 */
using System;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;
using System.Windows.Forms;
using Brivelin.AECPlus.BatiRoof;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.Roof;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Renderer;

namespace Brivelin.AECPlus.Elements.Roof
{
    [Serializable]
    public class RoofSurfaceProperties : AECRoofPartialProperties, ICyDialogPageProvider
    {

        private BaseRoofShape parentRoofReference;

        public RoofSurfaceProperties(Type baseObjectType, int subType)
            : base(baseObjectType, subType, false)
        {
            // Set after the base constructor, so it overwrites any dialog mode the base
            // constructor chose.
            preferedPageDialog = PageDialogType.singlePageMode;
        }

        public RoofSurfaceProperties(RoofSurfaceProperties source)
            : base(source)
        {
            CopyFields(this, source);

        }

        protected RoofSurfaceProperties(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }


        /// <summary>
        /// Copies only the parent roof reference; the base copy handles everything else.
        /// </summary>
        private static void CopyFields(RoofSurfaceProperties target, RoofSurfaceProperties source)
        {
            target.parentRoofReference = source.parentRoofReference;

        }
        public override void CopyValuesTo(CyDialogData destination)
        {
            if (destination == null) throw new BaseArgumentNullException("destination");
            if (destination == this) return;
            // A destination of another type fails at this direct cast with InvalidCastException. A
            // null destination throws and the same instance returns before any copy is made.
            RoofSurfaceProperties destProp = (RoofSurfaceProperties)destination;
            
            if (null == destProp) throw new BaseArgumentException(
                "destination object is not of type 'RoofSurfaceProperties'", "destination");
            base.CopyValuesTo(destination);
            CopyFields(destProp, this);
        }
        public override void CopyValuesFrom(CyDialogData source)
        {
            if (source == null) throw new BaseArgumentNullException("source");
            if (source == this) return;
            RoofSurfaceProperties srcProp = source as RoofSurfaceProperties;
            if (null == srcProp) throw new BaseArgumentException(
                "destination object is not of type 'RoofSurfaceProperties'", "source");
            base.CopyValuesFrom(source);
            CopyFields(this, srcProp);
        }
        /// <summary>
        /// adds the given pages to the dialog
        /// </summary>
        /// <param name="args">the parameters of the dialog so far</param>
        /// <returns></returns>
        public bool AddDialogPages(CyDialogPageArgs args)
        {
            // Adds no page itself: the pages come from the handlers of the adding and added
            // events. A handler exception is logged and the method returns false.
            bool bResult = false;
            try
            {
                AddDialogPagesEventArgs ae = new AddDialogPagesEventArgs(args);

                FireAddingDialogPages(ae);

                FireAddedDialogPages(ae);
                bResult = true;
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Error);
            }

            return bResult;

        }

        /// <summary>
        /// Creates a clone (deep copy) of this object.
        /// </summary>
        /// <returns> Returns a clone (deep copy) of this object. </returns>
        public override object Clone()
        {
            return new RoofSurfaceProperties(this);
        }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // Adds nothing beyond the base data, so parentRoofReference is not saved.
            base.GetObjectData(info, context);

        }

        public BaseRoofShape ParentRoofShape { get { return parentRoofReference; } }



    }
}
