/*
 * Holds the settings for dividing a beam: a divider object chosen by divide type, plus two copy
 * indexes that default to -1. The settings travel by serialization, cloning and the dialog copy
 * methods, which all end in CopyValuesTo_Private. Reading and writing defaults goes to the
 * divider, and AxisMeasure and DivideType read from it.
 */
namespace Brivelin.AECPlus.Elements.Beams
{
    using System;
    using System.Runtime.Serialization;
    using System.Windows.Forms;
    using Brivelin.CyGUI.Base;
    using Brivelin.AECPlus.Elements.Common;
    using Brivelin.PrilaZo;
    using Brivelin.Preview;
    using C = A;

    [Serializable]
    public class BeamDivideProperties : ComponentBaseProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider
    {
        /// <summary>
        /// Created in the type constructor, deserialized, or cloned from a source; the copy and
        /// forwarding members expect it to be non-null.
        /// </summary>
        private ParamFieldDivider mDivider;

        private int mCopyIndexToRoofSection = -1;
        private int mCopyIndexCrease = -1;

        /// <summary>
        /// eDivideType.flex selects a variable divider and between_invariable an invariable one;
        /// any other value throws.
        /// </summary>
        public BeamDivideProperties(eDivideType sepType, Type baseObjectType, int subType) : base(baseObjectType, subType)
        {
            switch (sepType)
            {
                case eDivideType.flex:
                    this.mDivider = new ParamDivideVariable();
                    return;
                case eDivideType.between_invariable:
                    this.mDivider = new ParamDivideInvariable();
                    return;
                default:
                    throw new Exception(C.SL.L(77));
            }
        }

        public BeamDivideProperties(BeamDivideProperties source) : base(source)
        {
            this.CopyValuesFrom(source);
        }

        /// <summary>
        /// The divider entry is required, but the two copy indexes are read in try blocks, so a
        /// stream without them still loads and both indexes fall back to -1.
        /// </summary>
        protected BeamDivideProperties(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            this.mDivider = (ParamFieldDivider)info.GetValue("Divider", typeof(ParamFieldDivider));
            try
            {
                this.mCopyIndexToRoofSection = (int)info.GetValue("CopyIndexToRoofSection", typeof(int));
            }
            catch
            {
                this.mCopyIndexToRoofSection = -1;
            }
            try
            {
                this.mCopyIndexCrease = (int)info.GetValue("CopyIndexCrease", typeof(int));
            }
            catch
            {
                this.mCopyIndexCrease = -1;
            }
        }
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("Divider", this.mDivider);
            info.AddValue("CopyIndexToRoofSection", this.mCopyIndexToRoofSection);
            info.AddValue("CopyIndexCrease", this.mCopyIndexCrease);
        }

        public override object Clone()
        {
            return new BeamDivideProperties(this);
        }

        /// <summary>
        /// The destination gets a clone of the source divider, not the source's reference, so later
        /// edits to one object's divider settings go through a separate instance.
        /// </summary>
        private static void CopyValuesTo_Private(BeamDivideProperties destination, BeamDivideProperties source)
        {
            destination.mDivider = source.mDivider.Clone() as ParamFieldDivider;
            destination.mCopyIndexCrease = source.mCopyIndexCrease;
            destination.mCopyIndexToRoofSection = source.mCopyIndexToRoofSection;
        }

        /// <summary>
        /// A null or non-divide destination throws, a self-copy does nothing, and base values are
        /// copied before the divider and indexes.
        /// </summary>
        public override void CopyValuesTo(CyDialogData destination)
        {
            if (destination == null)
            {
                throw new BaseArgumentNullException(C.SL.L(5058));
            }
            if (destination == this)
            {
                return;
            }
            // A destination of a different type yields null and is rejected by the null check.
            BeamDivideProperties prop = destination as BeamDivideProperties;
            if (prop == null)
            {
                throw new BaseArgumentException(C.SL.L(14492), C.SL.L(5058));
            }
            base.CopyValuesTo(destination);
            BeamDivideProperties.CopyValuesTo_Private(prop, this);
        }

        /// <summary>
        /// Same checks as CopyValuesTo with the direction reversed; the copy constructor relies on
        /// this to fill a new instance.
        /// </summary>
        public override void CopyValuesFrom(CyDialogData source)
        {
            if (source == null)
            {
                throw new BaseArgumentNullException(C.SL.L(5239));
            }
            if (source == this)
            {
                return;
            }
            BeamDivideProperties prop = source as BeamDivideProperties;
            if (prop == null)
            {
                throw new BaseArgumentException(C.SL.L(14492), C.SL.L(5239));
            }
            base.CopyValuesFrom(source);
            BeamDivideProperties.CopyValuesTo_Private(this, prop);
        }

        /// <summary>
        /// Fires the adding event and then the added event with one wrapper, and always returns
        /// true.
        /// </summary>
        public bool AddDialogPages(CyDialogPageArgs args)
        {
            AddDialogPagesEventArgs e = new AddDialogPagesEventArgs(args);
            this.FireAddingDialogPages(e);
            this.FireAddedDialogPages(e);
            return true;
        }

        /// <summary>
        /// The base result is stored but not used: with a category present the divider's result is
        /// returned, otherwise false.
        /// </summary>
        public override bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            bool returnValue = base.ReadDefaults(eventArgs);
            if (eventArgs.ConfigCategory != null)
            {
                return mDivider.ReadDefaults(eventArgs);
            }
            else return false;
        }

        /// <summary>
        /// The base is written first and its result ignored; the divider's result is returned when
        /// a category exists, otherwise false.
        /// </summary>
        public override bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            base.WriteDefaults(eventArgs);
            if (eventArgs.ConfigCategory != null)
            {
                return mDivider.WriteDefaults(eventArgs);
            }
            else return false;
        }

	private void fieldGroup_ButtonClicked(object sender, IObjectPickedEventArgs e)
	{
	}
        /// <summary>
        /// Reads through the Divider property, so the value reflects whichever divider class the
        /// constructor or a copy installed.
        /// </summary>
        public eDivideType DivideType
        {
            get
            {
                return this.Divider.DivideType;
            }
        }
        /// <summary>
        /// Reads and writes go straight to the divider; this object keeps no separate axis measure.
        /// </summary>
        public double AxisMeasure
        {
            get
            {
                return mDivider.AxisMeasure;
            }
            set
            {
                mDivider.AxisMeasure = value;
            }
        }

        public ParamFieldDivider Divider
        {
            get
            {
                return this.mDivider;
            }
        }

        public int RoofSectionCopyIndex
        {
            get
            {
                return this.mCopyIndexToRoofSection;
            }
            set
            {
                this.mCopyIndexToRoofSection = value;
            }
        }

        public int RoofCreaseCopyIndex
        {
            get
            {
                return this.mCopyIndexCrease;
            }
            set
            {
                this.mCopyIndexCrease = value;
            }
        }

	private void MultipleRoofBelonging_ButtonClicked(object sender, IObjectPickedEventArgs e)
	{}
    }
}
