/*
 * Holds the editable settings of a steel girder: its series and size names, a width and height,
 * and a material set. These settings travel by serialization, by cloning and by the dialog copy
 * methods. All copy paths end in CopyValuesTo_Private after the base class has copied its own
 * part. ReadDefaults and WriteDefaults move series, size and material between the object and a
 * configuration category and the user material store. GetCrosssectionInfo compares the origin of
 * the girder's first solid with the corners, edge midpoints and centre of a width-by-height
 * rectangle to find a reference point number and a local axis offset.
 */
namespace Brivelin.AECPlus.Elements.Beams
{
    using System;
    using System.Windows.Forms;
    using Brivelin.CyGUI.Base;
    using Brivelin.AECPlus.Elements.Common;
    using Brivelin.CyAEC;
    using Brivelin.CyAEC.Materials;
    using Brivelin.CyCore;
    using Brivelin.CyMath;
    using Brivelin.CyNcStruct;
    using Brivelin.CyNcStruct.Solids;
    using Brivelin.PrilaZo;
    using Brivelin.PrilaZo.Configuration;
    using Brivelin.Preview;
    using System.Runtime.Serialization;
    using ResourceHelper = Brivelin.AECPlus.ResourceHelper;
    using C = A;

    [Serializable]
    public class BaseSteelGirderProperties : AECNcNodeElementProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider
    {
        #region Felder
        /// <summary>
        /// Initial series and size come from C.SL.L; ReadDefaults later replaces them from the
        /// configuration, or with its own fallbacks when an option is missing.
        /// </summary>
        private string mSeries = C.SL.L(3815);
        private string mSize = C.SL.L(73956);

        /// <summary>
        /// Initial width and height, which are serialized and copied together with series and size.
        /// </summary>
        private double mWidth = 0.100;
        private double mHeight = 0.096;
        #endregion

        #region Konstruktion
        /// <summary>
        /// When createDefaultMaterials is true, the base constructor gets the flag and the material
        /// set is then rebuilt here by CreateDefaultMaterials, which clears anything already
        /// present.
        /// </summary>
        public BaseSteelGirderProperties(Type baseObjectType, int subType, bool createDefaultMaterials) : base(baseObjectType, subType, createDefaultMaterials)
        {
            if (createDefaultMaterials)
            {
                this.CreateDefaultMaterials();
            }
        }

        /// <summary>
        /// CopyValuesFrom copies the base values and the four fields; after that, if the source's
        /// parent is a BaseSteelGirder, this object's parent gets a clone of that parent's Bough.
        /// </summary>
        public BaseSteelGirderProperties(BaseSteelGirderProperties source) : base(source)
        {
            this.CopyValuesFrom(source);

            if (source.Parent != null)
            {
                BaseSteelGirder prnt = source.Parent as BaseSteelGirder;
                if (prnt != null)
                {
                    (base.Parent as BaseSteelGirder).Bough = prnt.Bough.Clone() as NcNode;
                }
            }
        }

        /// <summary>
        /// The keys read here must match those written in GetObjectData; SerializationInfo.GetValue
        /// throws when a key is absent, so streams without all four entries cannot be read.
        /// </summary>
        protected BaseSteelGirderProperties(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            this.mSeries = (string)info.GetValue("Series", typeof(string));
            this.mSize = (string)info.GetValue("Size", typeof(string));

            this.mWidth = (double)info.GetValue("Width", typeof(double));
            this.mHeight = (double)info.GetValue("Height", typeof(double));
        }
        #endregion

        #region public
        #region as ISerializable
        /// <summary>
        /// The base data is written first, then the four fields under the same names the
        /// deserialization constructor reads.
        /// </summary>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("Series", this.mSeries);
            info.AddValue("Size", this.mSize);

            info.AddValue("Width", this.mWidth);
            info.AddValue("Height", this.mHeight);
        }
        #endregion

        public override object Clone()
        {
            return new BaseSteelGirderProperties(this);
        }

        /// <summary>
        /// Shared by CopyValuesTo and CopyValuesFrom so both directions copy the same four fields;
        /// strings and doubles are assigned directly.
        /// </summary>
        private static void CopyValuesTo_Private(BaseSteelGirderProperties destination, BaseSteelGirderProperties source)
        {
            destination.mSeries = source.mSeries;
            destination.mSize = source.mSize;

            destination.mHeight = source.mHeight;
            destination.mWidth = source.mWidth;
        }

        /// <summary>
        /// Rejects null and non-girder destinations, returns at once when copying onto itself, and
        /// copies base values before the girder fields.
        /// </summary>
        public override void CopyValuesTo(CyDialogData destination)
        {
            if (destination == null)
            {
                throw new BaseArgumentNullException("destination");
            }
            if (destination == this)
            {
                return;
            }
            // A destination of a different type yields null and is rejected by the null check.
            BaseSteelGirderProperties prop = destination as BaseSteelGirderProperties;
            if (prop == null)
            {
                throw new BaseArgumentException(C.SL.L(20190), C.SL.L(5058));
            }
            base.CopyValuesTo(destination);
            BaseSteelGirderProperties.CopyValuesTo_Private(prop, this);
        }

        /// <summary>
        /// Mirrors CopyValuesTo: a null or foreign source throws, a self-copy does nothing, and
        /// base values are taken before the girder fields.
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
            BaseSteelGirderProperties prop = source as BaseSteelGirderProperties;
            if (prop == null)
            {
                throw new BaseArgumentException(C.SL.L(20190), C.SL.L(5239));
            }
            base.CopyValuesFrom(source);
            BaseSteelGirderProperties.CopyValuesTo_Private(this, prop);
        }

        /// <summary>
        /// Wraps the page arguments once and fires the adding event before the added event with the
        /// same object; the result is true in every case.
        /// </summary>
        public bool AddDialogPages(CyDialogPageArgs args)
        {
            AddDialogPagesEventArgs e = new AddDialogPagesEventArgs(args);
            this.FireAddingDialogPages(e);
            this.FireAddedDialogPages(e);
            return true;
        }

        /// <summary>
        /// The base defaults are read first, but its result is ignored; the method returns false
        /// only when there is no configuration category.
        /// </summary>
        public override bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            base.ReadDefaults(eventArgs);
            bool returnValue = true;
            CyConfigCategory categ = eventArgs.ConfigCategory;
            if (categ != null)
            {
                // A missing option or a null value falls back to the C.SL.L series and to "-" for
                // size, so stale values from an earlier read never survive.
                CyConfigOption opt = categ.Options["Series"];
                if ((opt != null) && (opt.Value != null))
                {
                    this.mSeries = (string)opt.Value;
                }
                else
                {
                    this.mSeries = C.SL.L(3815);
                }
                opt = categ.Options["Size"];
                if ((opt != null) && (opt.Value != null))
                {
                    this.mSize = (string)opt.Value;
                }
                else
                {
                    this.mSize = "-";
                }

                // The stored user material replaces the materials of this set; a default material
                // is used only when no stored one exists.
                AECMaterial mat = AECManager.UserMaterials[categ.ItemName, this.BaseObjectSubType, 0];
                if (mat == null)
                {
                    mat = AECManager.MaterialDatabase.CreateMaterial(AECManager.MaterialDatabase.GetDefaultMaterialName("DefaultNC_MaterialName"), false, true);
                }
                // When a material was found, any existing materials have their visual materials
                // disposed and are removed, so the set ends up holding exactly this one.
                if (mat != null)
                {
                    if (this.materials.Count > 0)
                    {
                        this.materials.DisposeVisuMaterials();
                        this.materials.Clear();
                    }
                    this.materials.Add(mat);
                }
            }
            else
            {
                returnValue = false;
            }
            // Runs whether or not a category was given, so a read that found no material and
            // started with an empty set still leaves at least one material.
            if (this.materials.Count == 0)
            {
                this.CreateDefaultMaterials();
            }
            return returnValue;
        }

        public override bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            base.WriteDefaults(eventArgs);
            bool returnValue = true;
            CyConfigCategory categ = eventArgs.ConfigCategory;
            if (categ != null)
            {
                // Passing true to the indexer is used with the option lookups; the value is
                // overwritten whenever the option exists.
                CyConfigOption opt = categ.Options["Series", true];
                if (opt != null)
                {
                    opt.Value = this.mSeries;
                }
                opt = categ.Options["Size", true];
                if (opt != null)
                {
                    opt.Value = this.mSize;
                }
                // Stores the first material under the category's item name, the base object
                // subtype and index 0, the same key ReadDefaults looks up, then writes the user
                // material store; it expects the set to hold at least one material.
                AECManager.UserMaterials.Add(new AECMaterialContainerElement(categ.ItemName, this.BaseObjectSubType, 0, this.materials[0] as AECMaterial));
                AECManager.UserMaterials.Write();
            }
            else
            {
                returnValue = false;
            }
            return returnValue;
        }

        private void pnlBoughSection_ButtonClicked(object sender, IObjectPickedEventArgs e)
        {
        }

        private void pnlSeries_ButtonClicked(object sender, IObjectPickedEventArgs e)
        {
        }
    #endregion

        /// <summary>
        /// Example: with Width 0.100 and Height 0.096, halfW is 0.05 and halfH 0.048; an origin at
        /// y 0.05, z -0.048 matches only the third test and gives refPoint 1. Any origin more than
        /// 1e-4 from all nine points leaves refPoint at -1 and returns false.
        /// </summary>
        public override bool GetCrosssectionInfo(out int refPoint, out Matrix34 localAxisMatrix)
        {
            refPoint = -1;
            localAxisMatrix = null;
            try
            {
                // Only a SolidPolyAlongSpline as the first solid of Bough is examined; any other
                // solid type returns false with refPoint -1 and a null matrix.
                SolidPolyAlongSpline solid = this.Bough.Solids[0] as SolidPolyAlongSpline;
                if (solid != null)
                {
                    const double precise = 1e-4D;
                    Vector3 origin = solid.Matrix.Origin;
                    double halfW = 0.5 * this.Width;
                    double halfH = 0.5 * this.Height;
                    // The tests run in sequence and each match overwrites refPoint, so if two
                    // points fall within tolerance of each other, as when Width or Height is near
                    // zero, the last matching test wins.
                    if (Util.NearEqual(origin.y, 0.0D, precise) && Util.NearEqual(origin.z, 0.0D, precise))
                    {
                        refPoint = 0;
                    }
                    if (Util.NearEqual(origin.y, -halfW, precise) && Util.NearEqual(origin.z, -halfH, precise))
                    {
                        refPoint = 2;
                    }
                    if (Util.NearEqual(origin.y, halfW, precise) && Util.NearEqual(origin.z, -halfH, precise))
                    {
                        refPoint = 1;
                    }
                    if (Util.NearEqual(origin.y, halfW, precise) && Util.NearEqual(origin.z, halfH, precise))
                    {
                        refPoint = 4;
                    }
                    if (Util.NearEqual(origin.y, -halfW, precise) && Util.NearEqual(origin.z, halfH, precise))
                    {
                        refPoint = 3;
                    }
                    if (Util.NearEqual(origin.y, 0.0D, precise) && Util.NearEqual(origin.z, -halfH, precise))
                    {
                        refPoint = 5;
                    }
                    if (Util.NearEqual(origin.y, halfW, precise) && Util.NearEqual(origin.z, 0.0D, precise))
                    {
                        refPoint = 8;
                    }
                    if (Util.NearEqual(origin.y, 0.0D, precise) && Util.NearEqual(origin.z, halfH, precise))
                    {
                        refPoint = 7;
                    }
                    if (Util.NearEqual(origin.y, -halfW, precise) && Util.NearEqual(origin.z, 0.0D, precise))
                    {
                        refPoint = 6;
                    }
                    // The axis matrix shifts by the origin's y and z with x set to zero, and it is
                    // produced even when no reference point matched.
                    localAxisMatrix = Matrix34.Translation(0.0D, origin.y, origin.z);
                    return (refPoint >= 0);
                }
                return false;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return false;
            }
        }

        public string Series
        {
            get
            {
                return this.mSeries;
            }
            set
            {
                this.mSeries = value;
            }
        }
        public string Size
        {
            get
            {
                return this.mSize;
            }
            set
            {
                this.mSize = value;
            }
        }

        /// <summary>
        /// Existing materials have their visual materials disposed and are removed before the
        /// default is added; if the database returns null, the set stays empty.
        /// </summary>
        public override void CreateDefaultMaterials()
        {
            if (this.materials.Count > 0)
            {
                this.materials.DisposeVisuMaterials();
                this.materials.Clear();
            }
            AECMaterial mat;
            string matName;
            matName = ResourceHelper.GetString("DefaultNC_MaterialName");
            mat = AECManager.MaterialDatabase.CreateMaterial(matName, false, true);
            if (mat != null)
            {
                int index = this.materials.Add(mat);
            }
        }
    }
}
