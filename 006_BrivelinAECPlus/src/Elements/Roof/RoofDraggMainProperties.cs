/*
 * Holds the settings of a roof dragg element: its type, overhang, start and end distances,
 * optional left and right tile rows with their distances, side and front distances, a circa
 * overhang, a first distance and a tile row count. These values move between four places: another
 * instance through CopyFields, binary serialization, dialog data exchange through CopyValuesTo and
 * CopyValuesFrom, and the config category of the dialog defaults. All fourteen persisted fields
 * are stored under their own field name as key in both serialization and config. A new field
 * therefore has to be added to CopyFields, GetObjectData, the serialization constructor,
 * ReadDefaults and WriteDefaults together. mTempFirstDistance takes part in none of these paths.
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
    /// <summary>
    /// The [Serializable] attribute, together with the protected (SerializationInfo,
    /// StreamingContext) constructor and the GetObjectData override, lets the binary formatter
    /// round-trip this type.
    /// </summary>
    [Serializable]
    public class RoofDraggMainProperties : AECRoofPartialProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider
    {



        /// <summary>
        /// Field initializers give a new instance an overhang of 1, side and front distances of
        /// 0.5, a circa overhang of 1 and a first distance of 0.32. ReadDefaults overwrites every
        /// one of them when a config category exists.
        /// </summary>
        private eDraggType mDraggType;
        private double mOverhang = 1;
        private double mDisToStart;
        private double mDisToEnd;
        private bool mIsTileRowLeft;
        private double mDisTileRowLeft;
        private bool mIsTileRowRight;
        private double mDisTileRowRight;
        private double mDraggDistSide = 0.5;
        private double mDraggDistFront = 0.5;

        private bool mIsCircaOverhang;
        private double mCircaOverhang = 1;
        private double mFirstDistance = 0.32;
        private int mCountTileRows = 0;

        /// <summary>
        /// Working value with no persistence: CopyFields, serialization and both defaults methods
        /// all skip it, so a clone or a deserialized instance starts with 0 here.
        /// </summary>
        private double mTempFirstDistance;

        /// <summary>
        /// Passes typeof(BaseRoofDragg), 0 and false to the base. The fields keep their initializer
        /// values until ReadDefaults or a copy replaces them.
        /// </summary>
        public RoofDraggMainProperties()
            : base(typeof(BaseRoofDragg), 0, false)
        {
        }

        /// <summary>
        /// The base copies its own state first, then CopyFields takes the fourteen persisted
        /// fields. source must not be null, because CopyFields reads its fields directly.
        /// </summary>
        public RoofDraggMainProperties(RoofDraggMainProperties source)
            : base(source)
        {
            CopyFields(this, source);
        }

        /// <summary>
        /// Each key must match the name written in GetObjectData. SerializationInfo.GetValue throws
        /// SerializationException for an absent name, so a stream lacking any one of these entries
        /// cannot be loaded.
        /// </summary>
        protected RoofDraggMainProperties(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {


            mDraggType = (eDraggType)info.GetValue("mDraggType", typeof(eDraggType));
            mOverhang = (Double)info.GetValue("mOverhang", typeof(Double));
            mDisToStart = (Double)info.GetValue("mDisToStart", typeof(Double));
            mDisToEnd = (Double)info.GetValue("mDisToEnd", typeof(Double));
            mIsTileRowLeft = (bool)info.GetValue("mIsTileRowLeft", typeof(bool));
            mDisTileRowLeft = (Double)info.GetValue("mDisTileRowLeft", typeof(Double));
            mIsTileRowRight = (bool)info.GetValue("mIsTileRowRight", typeof(bool));
            mDisTileRowRight = (Double)info.GetValue("mDisTileRowRight", typeof(Double));
            mDraggDistSide = (Double)info.GetValue("mDraggDistSide", typeof(Double));
            mDraggDistFront = (Double)info.GetValue("mDraggDistFront", typeof(Double));
            mIsCircaOverhang = (bool)info.GetValue("mIsCircaOverhang", typeof(bool));
            mCircaOverhang = (Double)info.GetValue("mCircaOverhang", typeof(Double));
            mFirstDistance = (Double)info.GetValue("mFirstDistance", typeof(Double));
            mCountTileRows = (int)info.GetValue("mCountTileRows", typeof(int));

        }

        /// <summary>
        /// Copies every persisted field from source into target. Both arguments must be non-null.
        /// mTempFirstDistance is left unchanged.
        /// </summary>
        private static void CopyFields(RoofDraggMainProperties target, RoofDraggMainProperties source)
        {
            target.mDraggType = source.mDraggType;
            target.mOverhang = source.mOverhang;
            target.mDisToStart = source.mDisToStart;
            target.mDisToEnd = source.mDisToEnd;

            target.mIsTileRowLeft = source.mIsTileRowLeft;
            target.mDisTileRowLeft = source.mDisTileRowLeft;
            target.mIsTileRowRight = source.mIsTileRowRight;
            target.mDisTileRowRight = source.mDisTileRowRight;
            target.mDraggDistSide = source.mDraggDistSide;
            target.mDraggDistFront = source.mDraggDistFront;

            target.mIsCircaOverhang = source.mIsCircaOverhang;
            target.mCircaOverhang = source.mCircaOverhang;
            target.mFirstDistance = source.mFirstDistance;
            target.mCountTileRows = source.mCountTileRows;
        }

        /// <summary>
        /// Pushes this object's values into destination. A null destination throws, the same
        /// instance returns at once, and a destination of another type is rejected by the direct
        /// cast with InvalidCastException. Base values are copied before the fields of this class.
        /// </summary>
        public override void CopyValuesTo(CyDialogData destination)
        {
            if (destination == null) throw new BaseArgumentNullException("destination");
            if (destination == this) return;
            RoofDraggMainProperties destProp = (RoofDraggMainProperties)destination;
            if (null == destProp) throw new BaseArgumentException(
                "destination object is not of type 'RoofDraggMainProperties'", "destination");
            base.CopyValuesTo(destination);
            CopyFields(destProp, this);
        }
        /// <summary>
        /// Mirror of CopyValuesTo: the 'as' cast turns a source of another type into null, which
        /// raises BaseArgumentException before any state has been changed.
        /// </summary>
        public override void CopyValuesFrom(CyDialogData source)
        {
            if (source == null) throw new BaseArgumentNullException("source");
            if (source == this) return;
            RoofDraggMainProperties srcProp = source as RoofDraggMainProperties;
            if (null == srcProp) throw new BaseArgumentException(
                "destination object is not of type 'RoofDraggMainProperties'", "source");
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
            // Adds no page itself. The pages come from the handlers of the adding and added
            // events, both raised with the same args wrapper, so a handler on the added event sees
            // whatever the adding handlers put in.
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
                // An exception from a handler is logged with its stack trace only and leaves the
                // result false; it does not reach the dialog.
                Logging.Log(this, e.StackTrace, LoggingType.Error);
            }

            return bResult;
        }

        #region ICyDialogDefaultsProvider Members

        /// <summary>
        /// Override of the base implementation of 'ReadDefaults'.
        /// Reads the default dialog setting for this property object.
        /// </summary>
        public override bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            // The base result is not folded into the return value; only the presence of a config
            // category decides it.
            bool result = base.ReadDefaults(eventArgs);

            bool bResult = true;

            CyConfigCategory cat = eventArgs.ConfigCategory;
            if (cat != null)
            {
                // Each option follows one pattern: a stored non-null value is cast to the field's
                // type, otherwise the field gets a hard-coded fallback.
                CyConfigOption op = cat.Options["mDraggType"];
                if (op != null && op.Value != null)
                    this.mDraggType = (eDraggType)op.Value;
                else 
                    this.mDraggType = eDraggType.rectangle;

                op = cat.Options["mOverhang"];
                if (op != null && op.Value != null)
                    this.mOverhang = (double)op.Value;
                else
                    this.mOverhang = 1;

                // These fallbacks differ from the field initializers. A category without
                // mDisToStart gives 0.5 and one without mDisToEnd gives 2, where a new instance
                // starts at 0 for both.
                op = cat.Options["mDisToStart"];
                if (op != null && op.Value != null) this.mDisToStart = (double)op.Value;
                else this.mDisToStart = 0.5;

                op = cat.Options["mDisToEnd"];
                if (op != null && op.Value != null)
                    this.mDisToEnd = (double)op.Value;
                else
                    this.mDisToEnd = 2;

                op = cat.Options["mIsTileRowLeft"];
                if (op != null && op.Value != null) this.mIsTileRowLeft = (bool)op.Value;
                else this.mIsTileRowLeft = false;

                op = cat.Options["mDisTileRowLeft"];
                if (op != null && op.Value != null) this.mDisTileRowLeft = (double)op.Value;
                else this.mDisTileRowLeft = 0;

                op = cat.Options["mIsTileRowRight"];
                if (op != null && op.Value != null)
                    this.mIsTileRowRight = (bool)op.Value;
                else
                    this.mIsTileRowRight = false;

                op = cat.Options["mDisTileRowRight"];
                if (op != null && op.Value != null)
                    this.mDisTileRowRight = (double)op.Value;
                else
                    this.mDisTileRowRight = 0;

                // Missing side and front distances fall back to 0.2 rather than the initializer's
                // 0.5. A missing mCircaOverhang or mFirstDistance likewise falls back to 0 instead
                // of 1 and 0.32.
                op = cat.Options["mDraggDistSide"];
                if (op != null && op.Value != null)
                    this.mDraggDistSide = (double)op.Value;
                else
                    this.mDraggDistSide = 0.2;

                op = cat.Options["mDraggDistFront"];
                if (op != null && op.Value != null) this.mDraggDistFront = (double)op.Value;
                else this.mDraggDistFront = 0.2;

                op = cat.Options["mIsCircaOverhang"];
                if (op != null && op.Value != null)
                    this.mIsCircaOverhang = (bool)op.Value;
                else
                    this.mIsCircaOverhang = false;

                op = cat.Options["mCircaOverhang"];
                if (op != null && op.Value != null)
                    this.mCircaOverhang = (double)op.Value;
                else
                    this.mCircaOverhang = 0;

                op = cat.Options["mFirstDistance"];
                if (op != null && op.Value != null) this.mFirstDistance = (double)op.Value;
                else this.mFirstDistance = 0;

                op = cat.Options["mCountTileRows"];
                if (op != null && op.Value != null)
                    this.mCountTileRows = (int)op.Value;
                else
                    this.mCountTileRows = 0;
            }
            else
            {
                // Without a category no field is touched, so the instance keeps its current values
                // and the call reports false.
                bResult = false;
            }
            // Runs in both branches, so an instance with an empty materials collection gets
            // default materials whether or not defaults were found.
            if (materials.Count == 0) CreateDefaultMaterials();

            return bResult;
        }

        /// <summary>
        /// Override of the base implementation of 'WriteDefaults'.
        /// Writes the default dialog setting for this property object.
        /// </summary>
        public override bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            // The base result is ignored; as in ReadDefaults, the return value only tells whether
            // a category was present. Values are stored under the same keys ReadDefaults reads, so
            // a round trip through the config restores all fourteen fields.
            base.WriteDefaults(eventArgs);

            bool bResult = true;

            CyConfigCategory cat = eventArgs.ConfigCategory;
            if (cat != null)
            {
                // An option lookup that returns null is skipped silently, and that value is not
                // saved.
                CyConfigOption op = cat.Options["mDraggType", true];
                if (op != null) op.Value = this.mDraggType;

                op = cat.Options["mOverhang", true];
                if (op != null) op.Value = this.mOverhang;

                op = cat.Options["mDisToStart", true];
                if (op != null) op.Value = this.mDisToStart;

                op = cat.Options["mDisToEnd", true];
                if (op != null) op.Value = this.mDisToEnd;

                op = cat.Options["mIsTileRowLeft", true];
                if (op != null) op.Value = this.mIsTileRowLeft;

                op = cat.Options["mDisTileRowLeft", true];
                if (op != null) op.Value = this.mDisTileRowLeft;

                op = cat.Options["mIsTileRowRight", true];
                if (op != null) op.Value = this.mIsTileRowRight;

                op = cat.Options["mDisTileRowRight", true];
                if (op != null) op.Value = this.mDisTileRowRight;

                op = cat.Options["mDraggDistSide", true];
                if (op != null) op.Value = this.mDraggDistSide;

                op = cat.Options["mDraggDistFront", true];
                if (op != null) op.Value = this.mDraggDistFront;

                op = cat.Options["mIsCircaOverhang", true];
                if (op != null) op.Value = this.mIsCircaOverhang;

                op = cat.Options["mCircaOverhang", true];
                if (op != null) op.Value = this.mCircaOverhang;

                op = cat.Options["mFirstDistance", true];
                if (op != null) op.Value = this.mFirstDistance;

                op = cat.Options["mCountTileRows", true];
                if (op != null) op.Value = this.mCountTileRows;

            }
            else
            {
                bResult = false;
            }

            return bResult;
        }

        #endregion

        /// <summary>
        /// Creates a clone (deep copy) of this object.
        /// </summary>
        /// <returns> Returns a clone (deep copy) of this object. </returns>
        public override object Clone()
        {
            // Goes through the copy constructor, so the clone carries all persisted fields, but
            // its TempFirstDistance is 0.
            return new RoofDraggMainProperties(this);
        }

        /// <summary>
        /// Writes the same fourteen keys the serialization constructor reads, after the base data.
        /// Renaming a key here without renaming it there stops saved data from loading.
        /// </summary>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);


            info.AddValue("mDraggType", mDraggType);
            info.AddValue("mOverhang", mOverhang);
            info.AddValue("mDisToStart", mDisToStart);
            info.AddValue("mDisToEnd", mDisToEnd);
            info.AddValue("mIsTileRowLeft", mIsTileRowLeft);
            info.AddValue("mDisTileRowLeft", mDisTileRowLeft);
            info.AddValue("mIsTileRowRight", mIsTileRowRight);
            info.AddValue("mDisTileRowRight", mDisTileRowRight);
            info.AddValue("mDraggDistSide", mDraggDistSide);
            info.AddValue("mDraggDistFront", mDraggDistFront);
            info.AddValue("mIsCircaOverhang", mIsCircaOverhang);
            info.AddValue("mCircaOverhang", mCircaOverhang);
            info.AddValue("mFirstDistance", mFirstDistance);
            info.AddValue("mCountTileRows", mCountTileRows);
        }


        /// <summary>
        /// The properties below store values as given, with no range check; a negative distance or
        /// count is accepted.
        /// </summary>
        public eDraggType DraggType
        {
            get { return mDraggType; }
            set { mDraggType = value; }
        }

        public double Overhang
        {
            get { return mOverhang; }
            set { mOverhang = value; }
        }

        public double DisToStart
        {
            get { return mDisToStart; }
            set { mDisToStart = value; }
        }

        public double DisToEnd
        {
            get { return mDisToEnd; }
            set { mDisToEnd = value; }
        }

        public bool IsTileRowLeft
        {
            get { return mIsTileRowLeft; }
            set { mIsTileRowLeft = value; }
        }

        public double DisTileRowLeft
        {
            get { return mDisTileRowLeft; }
            set { mDisTileRowLeft = value; }
        }

        public bool IsTileRowRight
        {
            get { return mIsTileRowRight; }
            set { mIsTileRowRight = value; }
        }

        public double DisTileRowRight
        {
            get { return mDisTileRowRight; }
            set { mDisTileRowRight = value; }
        }

        public double DraggDistSide
        {
            get { return mDraggDistSide; }
            set { mDraggDistSide = value; }
        }

        public double DraggDistFront
        {
            get { return mDraggDistFront; }
            set { mDraggDistFront = value; }
        }

        public bool IsCircaOverhang
        {
            get { return mIsCircaOverhang; }
            set { mIsCircaOverhang = value; }
        }

        public double CircaOverhang
        {
            get { return mCircaOverhang; }
            set { mCircaOverhang = value; }
        }

        public double FirstDistance
        {
            get { return mFirstDistance; }
            set { mFirstDistance = value; }
        }

        public double TempFirstDistance
        {
            get { return mTempFirstDistance; }
            set { mTempFirstDistance = value; }
        }

        public int CountTileRows
        {
            get { return mCountTileRows; }
            set { mCountTileRows = value; }
        }
    }
}
