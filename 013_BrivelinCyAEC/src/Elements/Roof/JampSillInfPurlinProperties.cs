/*
 * Holds the settings for an inferior purlin at a jamb or sill: a selector value plus a
 * TemplatePurlin that stores support height, ground distance and plumb distance. Pitch, overhang,
 * cladding, floor height and purlin size are read from the parent crease and its section. The
 * class supports copying, cloning and serialization, and reads and writes its values in a
 * "JambSillInfPurlin" config subcategory. Three solver methods each rearrange the eaves-height
 * relation used by GetEavesHeight to find one unknown, taking the eaves height from the section's
 * JampSillProps.
 */
using System;
using System.Runtime.Serialization;

using Brivelin.CyGUI.Base;
using Brivelin.CyCore;
using Brivelin.CyMath;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyAEC.Elements.Wall;

namespace Brivelin.CyAEC.Elements.Roof
{
    [Serializable()]
    public class JampSillInfPurlinProperties : CyDialogData, ICyDialogDefaultsProvider
    {
        /// <summary>
        /// Selects which quantity the user treats as variable; it is serialized, copied and stored
        /// in config as an int.
        /// </summary>
        private JampSillVariable variableValue;
        /// <summary>
        /// Backing store for SupportHeight_h, Distance_a, DistKerf_r and ParentCrease.
        /// </summary>
        private TemplatePurlin purlin = new TemplatePurlin();

        public JampSillInfPurlinProperties()
        {
            // New instances start with a purlin cross-section of 0.12 by 0.12.
            purlin.Size.x = .12;
            purlin.Size.y = .12;
        }

        /// <summary>
        /// Copying replaces the purlin created by the field initializer with a clone of the
        /// source's purlin.
        /// </summary>
        public JampSillInfPurlinProperties(JampSillInfPurlinProperties source)
        {
            CopyValuesFrom(source);
        }

        /// <summary>
        /// Reads the same two keys that GetObjectData writes.
        /// </summary>
        protected JampSillInfPurlinProperties(SerializationInfo info, StreamingContext context)
        {
            variableValue = (JampSillVariable)info.GetValue("variableValue", typeof(JampSillVariable));
            purlin = (TemplatePurlin)info.GetValue("purlin", typeof(TemplatePurlin));
        }

        #region Static Private Methods
        /// <summary>
        /// The purlin is cloned, so source and destination never share one purlin object.
        /// </summary>
        private static void CopyTo(JampSillInfPurlinProperties src, JampSillInfPurlinProperties dest)
        {
            dest.variableValue = src.variableValue;
            dest.purlin = src.purlin.Clone() as TemplatePurlin;
        }
        #endregion

        #region Override Methods
        /// <summary>
        /// Throws when source is null or of another type.
        /// </summary>
        public override void CopyValuesFrom(CyDialogData source)
        {
            JampSillInfPurlinProperties tmp = source as JampSillInfPurlinProperties;
            if (tmp == null)
                throw new BaseArgumentNullException("CyRefWallProperties.CopyValuesFrom(CyDialogData)");
            CopyTo(tmp, this);
        }

        public override void CopyValuesTo(CyDialogData destination)
        {
            JampSillInfPurlinProperties tmp = destination as JampSillInfPurlinProperties;
            // Same check as CopyValuesFrom: a destination of another type, or null, throws.
            if (!(destination is JampSillInfPurlinProperties))
                throw new BaseArgumentNullException("CyRefWallProperties.CopyValuesTo(CyDialogData)");
            CopyTo(this, tmp);
        }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            info.AddValue("variableValue", this.variableValue);
            info.AddValue("purlin", this.purlin);
        }
        #endregion

        public override object Clone()
        {
            return new JampSillInfPurlinProperties(this);
        }

        #region Public ICyDialogDefaultsProvider Methods
        /// <summary>
        /// Returns false when the category or any of the four options is missing, but keeps reading
        /// the others. It returns true, changing nothing, when the subcategory is missing. The
        /// purlin's own result does not affect the return value.
        /// </summary>
        public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            bool retVal = true;
            CyConfigCategory cat = eventArgs.ConfigCategory;
            if (cat != null)
            {
                CyConfigCategory catRoof = cat.FindCategory("JambSillInfPurlin");
                if (catRoof != null)
                {
                    // An option that exists with a null value falls back to 0.1 (or Height for the
                    // selector) and does not count as missing.
                    CyConfigOption dh = catRoof.Options["SupportHeight_h"];
                    if (dh == null)
                        retVal = false;
                    else
                        this.SupportHeight_h = dh.Value != null ? (double)dh.Value : 0.1;

                    dh = catRoof.Options["Distance_a"];
                    if (dh == null)
                        retVal = false;
                    else
                        this.Distance_a = dh.Value != null ? (double)dh.Value : 0.1;

                    dh = catRoof.Options["DistKerf_r"];
                    if (dh == null)
                        retVal = false;
                    else
                        this.DistKerf_r = dh.Value != null ? (double)dh.Value : 0.1;

                    dh = catRoof.Options["variableValue"];
                    if (dh == null)
                        retVal = false;
                    else
                        this.variableValue = dh.Value != null ? (JampSillVariable)dh.Value : JampSillVariable.Height;

                    // The purlin reads its own values from a separate named category, not from
                    // this subcategory.
                    purlin.CatName = "ConfigRafterInfPurlin";
                    bool didPurl = purlin.ReadDefaults(eventArgs);
                }
            }
            else
                retVal = false;
            return retVal;
        }

        /// <summary>
        /// Creates the subcategory if needed, then writes each value only where the option already
        /// holds a non-null value. The result comes from persisting the configuration.
        /// </summary>
        public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            bool retVal = true;
            CyConfigCategory cat = eventArgs.ConfigCategory;
            if (cat != null)
            {
                CyConfigCategory catRoof = cat.FindCategory("JambSillInfPurlin");
                if (catRoof == null)
                {
                    catRoof = new CyConfigCategory("JambSillInfPurlin");
                    int index = cat.Categories.Add(catRoof);
                }

                // The second argument asks for the option to be created when absent.
                CyConfigOption dh = catRoof.Options["SupportHeight_h", true];

                if (dh != null)
                    if (dh.Value != null)
                        dh.Value = this.SupportHeight_h;

                dh = catRoof.Options["Distance_a", true];

                if (dh != null)
                    if (dh.Value != null)
                        dh.Value = this.Distance_a;

                dh = catRoof.Options["variableValue", true];

                if (dh != null)
                    if (dh.Value != null)
                        dh.Value = (int)this.variableValue;

                purlin.CatName = "ConfigRafterInfPurlin";
                bool didPurl = purlin.WriteDefaults(eventArgs);
                retVal = cat.Configuration.PersistChanges();
            }
            else
                retVal = false;
            return retVal;
        }
        #endregion

        #region Public Methods
        public void RefreshValues()
        {
        }

        /// <summary>
        /// Eaves height = h + T + r/cos p − (P + a)·tan p + C − F. At p = 45°, with h 1.0, T 0.2, r
        /// 0.1, P 0.5, a 0.3, C 0.05 and F 0, this gives 1.0 + 0.2 + 0.1414 − 0.8 + 0.05 = 0.5914.
        /// </summary>
        public double GetEavesHeight()
        {
            RefreshValues();
            // Pitches near or beyond 90° make the cosine about 0 or negative; 0 is returned
            // instead of dividing by it.
            if (Util.Cos(PitchDEG * Math.PI / 180) < 1e-05)
                return 0.0;

            double roofOffset = DistKerf_r / Util.Cos(PitchDEG * Math.PI / 180);
            double raftOffset = (Prjct + this.Distance_a) * Util.Tan(PitchDEG * Math.PI / 180);

            return SupportHeight_h + Thickness + roofOffset - raftOffset + Cladding - Floor;
        }

        /// <summary>
        /// Solves the eaves relation for Distance_a using the section's eaves height, then stores
        /// the result. With the GetEavesHeight example values and eaves 0.5914, it gives (1.0 + 0.2
        /// + 0.1414 − 0.5914 − 0 − 0.5 + 0.05) / 1 = 0.3.
        /// </summary>
        public double GetDistance()
        {
            RefreshValues();
            double eaves = this.ParentCrease.ParentSection.JampSillProps.GetEavesHeight();

            if (Util.Cos(PitchDEG * Math.PI / 180) < 1e-05)
                return 0.0;

            double roofOffset = DistKerf_r / Util.Cos(PitchDEG * Math.PI / 180);
            double raftOffset = Prjct * Util.Tan(PitchDEG * Math.PI / 180);
            double result = (SupportHeight_h + Thickness + roofOffset - eaves - Floor - raftOffset + Cladding) / Util.Tan(PitchDEG * Math.PI / 180);

            // The solved value is written into the purlin, so it changes the stored settings.
            this.Distance_a = result;
            return result;
        }

        /// <summary>
        /// Solves the same relation for DistKerf_r and stores it. With the example values: (0 +
        /// 0.5914 + 0.8 − 1.25) × 0.7071 ≈ 0.1.
        /// </summary>
        public double GetWood()
        {
            RefreshValues();
            double eaves = this.ParentCrease.ParentSection.JampSillProps.GetEavesHeight();

            if (Util.Cos(PitchDEG * Math.PI / 180) < 1e-05)
                return 0.0;

            double raftOffset = (Prjct + this.Distance_a) * Util.Tan(PitchDEG * Math.PI / 180);
            double result = ((Floor + eaves + raftOffset - (SupportHeight_h + Thickness + Cladding)) * Util.Cos(PitchDEG * Math.PI / 180));
            
            this.DistKerf_r = result;
            return result;
        }

        /// <summary>
        /// Solves the relation for the support height without storing it. With the example values:
        /// 0.5914 − 0.05 + 0.8 − 0.1414 − 0.2 + 0 = 1.0.
        /// </summary>
        public double GetSupportheight()
        {
            RefreshValues();
            double eaves = this.ParentCrease.ParentSection.JampSillProps.GetEavesHeight();

            if (Util.Cos(PitchDEG * Math.PI / 180) < 1e-05)
                return 0.0;

            double roofOffset = DistKerf_r / Util.Cos(PitchDEG * Math.PI / 180);
            double raftOffset = (Prjct + this.Distance_a) * Util.Tan(PitchDEG * Math.PI / 180);

            return eaves - Cladding + raftOffset - roofOffset - Thickness + Floor;
        }
        #endregion

        #region Properties
        /// <summary>
        /// These three values live on the purlin, so they travel with it when it is cloned or
        /// serialized.
        /// </summary>
        public double SupportHeight_h
        {
            get { return purlin.SuppHeight; }
            set { purlin.SuppHeight = value; }
        }

        public double Distance_a
        {
            get { return purlin.GroundDist; }
            set { purlin.GroundDist = value; }
        }

        public double DistKerf_r
        {
            get { return purlin.PlumbDis; }
            set { purlin.PlumbDis = value; }
        }

        public JampSillVariable VariableValue
        {
            get { return variableValue; }
            set { variableValue = value; }
        }

        /// <summary>
        /// The crease is stored on the purlin; Prjct, Cladding, Floor, Thickness and Width
        /// dereference it without a null check.
        /// </summary>
        public RoofCrease ParentCrease
        {
            get { return purlin.ParentCrease; }
            set { purlin.ParentCrease = value; RefreshValues(); }
        }

        /// <summary>
        /// In radians; without a crease it defaults to π/4, the same 45° that PitchDEG returns.
        /// </summary>
        public double Pitch
        {
            get
            {
                if (this.ParentCrease != null)
                    return this.ParentCrease.Pitch;
                return Math.PI * 0.25;
            }
        }
        #endregion


        #region Properties
        public double PitchDEG
        {
            get
            {
                if (this.ParentCrease != null)
                    return this.ParentCrease.Pitch * 180 / Math.PI;
                return 45;
            }
        }

        /// <summary>
        /// Reads and writes the crease's overhang, so setting it changes the crease itself.
        /// </summary>
        public double Prjct
        {
            get
            {
                return ParentCrease.Overhang;
            }
            set
            {
                ParentCrease.Overhang = value;
            }
        }

        public double Cladding
        {
            get
            {
                return ParentCrease.RoofCladdingThickness;
            }
            set
            {
                ParentCrease.RoofCladdingThickness = value;
            }
        }

        public double Floor
        {
            get
            {
                return ParentCrease.FloorHeightPreset;
            }
        }

        /// <summary>
        /// Thickness and Width are stored on the parent section, so a change affects everything
        /// that reads them from that section.
        /// </summary>
        public double Thickness
        {
            get
            {
                return ParentCrease.ParentSection.InferiorPurlinHeight;
            }
            set
            {
                ParentCrease.ParentSection.InferiorPurlinHeight = value;
            }
        }
        
        public double Width
        {
            get
            {
                return ParentCrease.ParentSection.InferiorPurlinWidth;
            }
            set
            {
                ParentCrease.ParentSection.InferiorPurlinWidth = value;
            }
        }

        public TemplatePurlin Purlin
        {
            get { return purlin; }
            set { purlin = value; }
        }
        #endregion
    }
}
