/*
 * Holds one stair's settings for handrail, foot rail, newels and staves as 24 value fields, and
 * moves them along three paths. Copying through the copy constructor or Clone transfers all 24
 * fields. Binary serialization stores 19 of them, and the other 5 return to their field
 * initializers. The dialog defaults methods read and write all 24 fields as named options of a
 * configuration category. The wooden constructor and SetDefaultValues switch the same seven
 * dimensions between a wooden preset and a plain one.
 */
using System;
using System.Runtime.Serialization;

using Brivelin.CyGUI.Base;

namespace Brivelin.CyAEC.Elements.Stair
{
    /// <summary>
    /// Klasse zum Ablegen, austauschen und clonen der Handlaufdaten der StairHandrails
    /// </summary>
    [Serializable]
    public class HandrailProperties : ICloneable, ISerializable, ICyDialogDefaultsProvider
    {
        #region members

        /// <summary>
        /// Only the wooden constructor, the copy constructor, the copy of the dialog defaults and
        /// ReadDefaults set this flag; serialization leaves it at false.
        /// </summary>
        private bool mWoodenHandrail = false;
        /// <summary>
        /// Starts as true. Both serialization and the dialog defaults store it under the key
        /// CreateHandrail, and the copy constructor copies it.
        /// </summary>
        private bool mCreateHandrail = true;
        /// <summary>
        /// Initial value 0.025 differs from the ReadDefaults fallback of 0.25, so a fresh instance
        /// and one read from an empty category start with different displacements.
        /// </summary>
        private double mDisplacement = 0.025;

        /// <summary>
        /// Not serialized, so it resets to 0 after a round trip through GetObjectData.
        /// </summary>
        private double mNewelDisplacement = 0;

        /// <summary>
        /// Each ReadDefaults fallback for these five handrail fields equals its initializer, so a
        /// category without handrail options yields the same handrail as a fresh instance.
        /// </summary>
        private bool mHandrail = true;
        private double mHandrailHeight = 0.9;
        private eRailform mHandrailform = eRailform.Type01;
        private double mHandrailWidth = 0.05;
        private double mHandrailThickness = 0.01;

        /// <summary>
        /// The foot rail values use keys spelled Footrail both in serialization and in the dialog
        /// category. The wooden preset turns this flag off and sets the thickness to 0.05. The
        /// plain preset turns it back on and sets the thickness to 0.01.
        /// </summary>
        private bool mFoodrail = true;
        private double mFoodrailHeight = 0.25;
        private eRailform mFoodrailform = eRailform.Type01;
        private double mFoodrailWidth = 0.05;
        private double mFoodrailThickness = 0.01;

        /// <summary>
        /// Neither preset changes the newel values, so wooden and plain instances share width,
        /// thickness and diameter of 0.05. Of the newel values, only mNewelDisplacement is left out
        /// of serialization.
        /// </summary>
        private eNewelNStaves mNewelform = eNewelNStaves.Square ;
        private double mNewelWidth = 0.05;
        private double mNewelThickness = 0.05;
        private double mNewelDiameter = 0.05;

        /// <summary>
        /// The presets switch stave width, thickness and diameter between 0.02 for plain and 0.03
        /// for wooden.
        /// </summary>
        private eNewelNStaves mStavesform = eNewelNStaves.Square;
        private double mStavesWidth = 0.02;
        private double mStavesThickness = 0.02;
        private double mStavesDiameter = 0.02;
        /// <summary>
        /// Distance and displacement of the staves are not serialized; they keep their
        /// field defaults in restored instances.
        /// </summary>
        private double mStavesDistance = 0.12;
        /// <summary>
        /// The wooden preset sets 0.01 and the plain one 0.015. Because this field is not
        /// serialized, a wooden instance restored from a stream reports 0.015.
        /// </summary>
        private double mStavesDisplacement = 0.015;
        #endregion

        #region constructors

        /// <summary>
        /// Every field keeps its initializer, and those values match the plain preset with
        /// WoodenHandrail false.
        /// </summary>
        public HandrailProperties()
        {
        }
        /// <summary>
        /// Applies the same wooden overrides as SetDefaultValues(true); the two lists must stay in
        /// step. With wooden false every field keeps its initializer.
        /// </summary>
        public HandrailProperties(bool wooden)
        {
            mWoodenHandrail = wooden;
            // Fields not listed in this branch, such as the handrail height and width and all
            // newel values, are the same for both kinds. For example, HandrailHeight stays 0.9.
            if (wooden)
            {
                mHandrailThickness = 0.05;
                mFoodrail = false;
                mFoodrailThickness = 0.05;
                mStavesWidth = 0.03 ;
                mStavesThickness = 0.03;
                mStavesDiameter = 0.03;
                mStavesDisplacement = 0.01;
            }
        }
        /// <summary>
        /// Copies every field through CopyHandrailProperties.
        /// </summary>
        public HandrailProperties(HandrailProperties source)
        {
            // The field initializers have already run before this call. Every one of the 24 fields
            // is then overwritten from source. A null source throws NullReferenceException inside
            // the copy.
            this.CopyHandrailProperties(this, source);
        }

        #endregion

        #region serialization

        /// <summary>
        /// Deserialization constructor. Every key read here must be written by GetObjectData; a
        /// missing key makes GetValue throw a SerializationException, so adding a field means
        /// changing both methods together.
        /// </summary>
        public HandrailProperties(SerializationInfo info, StreamingContext context)
        {
            // This body runs after the field initializers, so the five fields that have no key
            // here keep their initializer values. For example, an instance saved with Displacement
            // 0.25 comes back with 0.025.
            mCreateHandrail =    (bool)info.GetValue("CreateHandrail",    typeof(bool));
            mHandrail =          (bool)info.GetValue("Handrail",          typeof(bool));
            // GetValue is asked for the enum type, which matches the boxed enum that AddValue
            // stored in GetObjectData.
            mHandrailform =       (eRailform)info.GetValue("Handrailform",      typeof(eRailform));
            mHandrailHeight =    (double)info.GetValue("HandrailHeight",    typeof(double));
            mHandrailWidth =     (double)info.GetValue("HandrailWidth",     typeof(double));
            mHandrailThickness = (double)info.GetValue("HandrailThickness", typeof(double));
            // Stored under "Footrail" although the field is spelled Foodrail; the key is what
            // persisted data depends on, so it must not follow the field name.
            mFoodrail =          (bool)info.GetValue("Footrail",          typeof(bool));
            mFoodrailform =       (eRailform)info.GetValue("Footrailform",      typeof(eRailform));
            mFoodrailHeight =    (double)info.GetValue("FootrailHeight",    typeof(double));
            mFoodrailWidth =     (double)info.GetValue("FootrailWidth",     typeof(double));
            mFoodrailThickness = (double)info.GetValue("FootrailThickness", typeof(double));

            mNewelform = (eNewelNStaves)info.GetValue("Newelform", typeof(eNewelNStaves));
            mNewelWidth = (double)info.GetValue("NewelWidth", typeof(double));
            mNewelThickness = (double)info.GetValue("NewelThickness", typeof(double));
            mNewelDiameter = (double)info.GetValue("NewelDiameter", typeof(double));

            mStavesform = (eNewelNStaves)info.GetValue("Stavesform", typeof(eNewelNStaves));
            mStavesWidth = (double)info.GetValue("StavesWidth", typeof(double));
            mStavesThickness = (double)info.GetValue("StavesThickness", typeof(double));
            mStavesDiameter = (double)info.GetValue("StavesDiameter", typeof(double));
        }
        /// <summary>
        /// Writes only rail, newel and staves geometry plus the create flag; wooden flag,
        /// displacement, newel displacement, staves distance and staves displacement are not
        /// persisted.
        /// </summary>
        public void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // SerializationInfo looks values up by name, so the order here does not matter. Each
            // name must still match the deserialization constructor's string exactly.
            info.AddValue("CreateHandrail", mCreateHandrail);
            info.AddValue("Handrail", mHandrail);
            info.AddValue("Handrailform", mHandrailform);
            info.AddValue("HandrailHeight", mHandrailHeight);
            info.AddValue("HandrailWidth", mHandrailWidth);
            info.AddValue("HandrailThickness", mHandrailThickness);
            // Writes the Footrail keys that the deserialization constructor reads. Renaming them
            // would stop saved data from loading.
            info.AddValue("Footrail", mFoodrail);
            info.AddValue("Footrailform", mFoodrailform);
            info.AddValue("FootrailHeight", mFoodrailHeight);
            info.AddValue("FootrailWidth", mFoodrailWidth);
            info.AddValue("FootrailThickness", mFoodrailThickness);

            info.AddValue("Newelform", mNewelform);
            info.AddValue("NewelWidth", mNewelWidth);
            info.AddValue("NewelThickness", mNewelThickness);
            info.AddValue("NewelDiameter", mNewelDiameter);

            info.AddValue("Stavesform", mStavesform);
            info.AddValue("StavesWidth", mStavesWidth);
            info.AddValue("StavesThickness", mStavesThickness);
            info.AddValue("StavesDiameter", mStavesDiameter);
        }
        #endregion

        #region ICloneable Members

        /// <summary>
        /// Returns a new instance built by the copy constructor.
        /// </summary>
        public object Clone()
        {
            // Per ICloneable the return type is object, so callers cast the result back to
            // HandrailProperties.
            return new HandrailProperties(this);
        }

        #endregion

        #region accessors

        /// <summary>
        /// No property validates or normalizes its value. Negative, zero or NaN dimensions are
        /// stored as given, and setting one never updates a related field.
        /// </summary>
        public bool CreateHandrail
        {
            get
            {
                return mCreateHandrail;
            }

            set
            {
                mCreateHandrail = value;
            }
        }

        /// <summary>
        /// Setting this flag does not apply the wooden dimensions. A caller that switches the kind
        /// also calls SetDefaultValues with the same value to change the seven preset fields.
        /// </summary>
        public bool WoodenHandrail
        {
            get
            {
                return this.mWoodenHandrail;
            }
            set
            {
                this.mWoodenHandrail = value;
            }
        }
        /// <summary>
        /// Survives Clone and the dialog defaults. After binary deserialization it resets to 0.025.
        /// </summary>
        public double Displacement
        {
            get { return mDisplacement     ; }
            set { mDisplacement = value    ; }
        }
        public bool Handrail
        {
            get { return mHandrail         ; }
            set { mHandrail = value        ; }
        }
        public eRailform Handrailform
        {
            get { return mHandrailform      ; }
            set { mHandrailform = value     ; }
        }
        public double HandrailHeight
        {
            get { return mHandrailHeight   ; }
            set { mHandrailHeight = value  ; }
        }
        public double HandrailWidth
        {
            get { return mHandrailWidth    ; }
            set { mHandrailWidth = value   ; }
        }
        public double HandrailThickness
        {
            get { return mHandrailThickness; }
            set { mHandrailThickness = value;}
        }
        public bool   Foodrail 
        {
            get { return mFoodrail         ; }
            set { mFoodrail = value        ; }    
        }
        public eRailform Foodrailform
        {
            get { return mFoodrailform      ; }
            set { mFoodrailform = value     ; }
        }
        public double FoodrailHeight
        {
            get { return mFoodrailHeight   ; }
            set { mFoodrailHeight = value  ; }
        }
        public double FoodrailWidth
        {
            get { return mFoodrailWidth    ; }
            set { mFoodrailWidth = value   ; }
        }
        public double FoodrailThickness
        {
            get { return mFoodrailThickness; }
            set { mFoodrailThickness = value;}
        }
        public eNewelNStaves Newelform
        {
            get { return mNewelform         ; }
            set { mNewelform = value        ; }
        }
        public double NewelWidth
        {
            get { return mNewelWidth        ; }
            set { mNewelWidth = value       ; }
        }
        public double NewelThickness
        {
            get { return mNewelThickness    ; }
            set { mNewelThickness = value   ; }
        }
        public double NewelDiameter
        {
            get { return mNewelDiameter     ; }
            set { mNewelDiameter = value    ; }
        }
        /// <summary>
        /// Its initial value is 0, and no preset touches it. Only ReadDefaults, the copy and this
        /// setter change it.
        /// </summary>
        public double NewelDisplacement
        {
            get { return mNewelDisplacement; }
            set { mNewelDisplacement = value; }
        }
        public eNewelNStaves Stavesform
        {
            get { return mStavesform         ; }
            set { mStavesform = value        ; }
        }
        public double StavesWidth
        {
            get { return mStavesWidth        ; }
            set { mStavesWidth = value       ; }
        }
        public double StavesThickness
        {
            get { return mStavesThickness    ; }
            set { mStavesThickness = value   ; }
        }
        public double StavesDiameter
        {
            get { return mStavesDiameter     ; }
            set { mStavesDiameter = value    ; }
        }
        /// <summary>
        /// Only this setter, ReadDefaults and the copy change it. Neither preset alters the 0.12
        /// default.
        /// </summary>
        public double StavesDistance
        {
            get { return mStavesDistance    ; }
            set { mStavesDistance = value   ; }
        }
        public double StavesDisplacement
        {
            get { return mStavesDisplacement; }
            set { mStavesDisplacement = value; }
        }

        #endregion

        /// <summary>
        /// Field-by-field value copy; all members are value types, so source and destination share
        /// no state afterwards. The destination is passed in even though the only caller passes
        /// this.
        /// </summary>
        private void CopyHandrailProperties(HandrailProperties destin, HandrailProperties source)
        {
            // Also copies the wooden flag and the four doubles that are not serialized. A clone
            // therefore keeps values that a serialization round trip would reset.
            destin.mCreateHandrail = source.mCreateHandrail;
            destin.mWoodenHandrail = source.mWoodenHandrail;
            destin.mDisplacement = source.mDisplacement;
            destin.mNewelDisplacement = source.mNewelDisplacement;
            destin.mStavesDistance = source.mStavesDistance;
            destin.mStavesDisplacement = source.mStavesDisplacement;
            destin.mHandrail = source.mHandrail;
            destin.mHandrailform = source.mHandrailform;
            destin.mHandrailHeight = source.mHandrailHeight;
            destin.mHandrailWidth = source.mHandrailWidth;
            destin.mHandrailThickness = source.mHandrailThickness;
            destin.mFoodrail = source.mFoodrail;
            destin.mFoodrailform = source.mFoodrailform;
            destin.mFoodrailHeight = source.mFoodrailHeight;
            destin.mFoodrailWidth = source.mFoodrailWidth;
            destin.mFoodrailThickness = source.mFoodrailThickness;

            destin.mNewelform = source.mNewelform;
            destin.mNewelWidth = source.mNewelWidth;
            destin.mNewelThickness = source.mNewelThickness;
            destin.mNewelDiameter = source.mNewelDiameter;

            destin.mStavesform = source.mStavesform;
            destin.mStavesWidth = source.mStavesWidth;
            destin.mStavesThickness = source.mStavesThickness;
            destin.mStavesDiameter = source.mStavesDiameter;
        }

        /// <summary>
        /// Method to set default values
        /// </summary>
        /// <param name="wooden">Default Values for a wooden handrail</param>
        public void SetDefaultValues(bool wooden)
        {
            // Changes only seven fields and leaves mWoodenHandrail as it was. The caller keeps the
            // flag and these values in agreement.
            if(wooden)
            {
                // These are the same seven values the wooden constructor sets.
                mHandrailThickness = 0.05;
                mFoodrail = false;
                mFoodrailThickness = 0.05;
                mStavesWidth = 0.03;
                mStavesThickness = 0.03;
                mStavesDiameter = 0.03;
                mStavesDisplacement = 0.01;
            }
            else
            {
                // These values equal the field initializers, so a wooden instance called with
                // false goes from stave width 0.03 back to 0.02 and has its foot rail enabled
                // again. Handrail height, newels and stave distance are not affected.
                mHandrailThickness = 0.01;
                mFoodrail = true;
                mFoodrailThickness = 0.01;
                mStavesWidth = 0.02;
                mStavesThickness = 0.02;
                mStavesDiameter = 0.02;
                mStavesDisplacement = 0.015;
            }
        }

        #region ICyDialogDefaultsProvider Members

        /// <summary>
        /// Loads every option from the dialog category, falling back to a built-in value when the
        /// option or its value is null. Returns false and leaves all fields unchanged when no
        /// category is given.
        /// </summary>
        public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            // Stays true unless the category is missing. A failing cast throws an exception rather
            // than returning false.
            bool bResult = true;

            // eventArgs is dereferenced without a check, so a null argument throws
            // NullReferenceException.
            Brivelin.PrilaZo.Configuration.CyConfigCategory cat = eventArgs.ConfigCategory;
            if (cat != null)
            {
                // Each option is handled on its own. A category holding only some options updates
                // those and resets every other field to its fallback rather than keeping its
                // current value. For example, a category holding only HandrailHeight 1.0 gives a
                // height of 1.0 and a displacement of 0.25.
                Brivelin.PrilaZo.Configuration.CyConfigOption parameter = cat.Options["CreateHandrail"];
                // The casts assume the stored value has the exact boxed type; a value of another
                // type, e.g. an int for a double, throws InvalidCastException.
                mCreateHandrail = parameter != null && parameter.Value != null ? (bool)parameter.Value : true;

                // The fields are assigned in order, so an exception from one cast leaves the
                // fields read before it already changed. The wooden flag is restored as stored,
                // without applying the preset, and the dimensions come from their own options.
                parameter = cat.Options["WoodenHandrail"];
                mWoodenHandrail = parameter != null && parameter.Value != null ? (bool)parameter.Value : false;

                parameter = cat.Options["Displacement"];
                // Fallback 0.25 here, not the 0.025 field initializer.
                mDisplacement = parameter != null && parameter.Value != null ? (double)parameter.Value : 0.25;

                parameter = cat.Options["Handrail"];
                mHandrail = parameter != null && parameter.Value != null ? (bool)parameter.Value : true;

                parameter = cat.Options["HandrailHeight"];
                mHandrailHeight = parameter != null && parameter.Value != null ? (double)parameter.Value : 0.9;

                parameter = cat.Options["Handrailform"];
                mHandrailform = parameter != null && parameter.Value != null ? (eRailform)parameter.Value : eRailform.Type01;

                parameter = cat.Options["HandrailWidth"];
                mHandrailWidth = parameter != null && parameter.Value != null ? (double)parameter.Value : 0.05;

                parameter = cat.Options["HandrailThickness"];
                mHandrailThickness = parameter != null && parameter.Value != null ? (double)parameter.Value : 0.01;

                parameter = cat.Options["Footrail"];
                mFoodrail = parameter != null && parameter.Value != null ? (bool)parameter.Value : true;

                parameter = cat.Options["FootrailHeight"];
                // Fallback 0.9 matches the handrail height, not the 0.25 foot rail field
                // initializer.
                mFoodrailHeight = parameter != null && parameter.Value != null ? (double)parameter.Value : 0.9;

                parameter = cat.Options["Footrailform"];
                mFoodrailform = parameter != null && parameter.Value != null ? (eRailform)parameter.Value : eRailform.Type01;

                parameter = cat.Options["FootrailWidth"];
                mFoodrailWidth = parameter != null && parameter.Value != null ? (double)parameter.Value : 0.05;

                parameter = cat.Options["FootrailThickness"];
                mFoodrailThickness = parameter != null && parameter.Value != null ? (double)parameter.Value : 0.01;

                parameter = cat.Options["Newelform"];
                mNewelform = parameter != null && parameter.Value != null ? (eNewelNStaves)parameter.Value : eNewelNStaves.Square;

                parameter = cat.Options["NewelWidth"];
                mNewelWidth = parameter != null && parameter.Value != null ? (double)parameter.Value : 0.05;

                parameter = cat.Options["NewelThickness"];
                mNewelThickness = parameter != null && parameter.Value != null ? (double)parameter.Value : 0.05;

                parameter = cat.Options["NewelDiameter"];
                mNewelDiameter = parameter != null && parameter.Value != null ? (double)parameter.Value : 0.05;

                // The dialog defaults include NewelDisplacement, although serialization omits it.
                parameter = cat.Options["NewelDisplacement"];
                mNewelDisplacement = parameter != null && parameter.Value != null ? (double)parameter.Value : 0;

                parameter = cat.Options["Stavesform"];
                mStavesform = parameter != null && parameter.Value != null ? (eNewelNStaves)parameter.Value : eNewelNStaves.Square;

                parameter = cat.Options["StavesWidth"];
                mStavesWidth = parameter != null && parameter.Value != null ? (double)parameter.Value : 0.02;

                parameter = cat.Options["StavesThickness"];
                mStavesThickness = parameter != null && parameter.Value != null ? (double)parameter.Value : 0.02;

                parameter = cat.Options["StavesDiameter"];
                mStavesDiameter = parameter != null && parameter.Value != null ? (double)parameter.Value : 0.02;

                parameter = cat.Options["StavesDistance"];
                mStavesDistance = parameter != null && parameter.Value != null ? (double)parameter.Value : 0.12;

                parameter = cat.Options["StavesDisplacement"];
                mStavesDisplacement = parameter != null && parameter.Value != null ? (double)parameter.Value : 0.015;
            }
            else
            {
                // Without a category no field is touched.
                bResult = false;
            }

            return bResult;
        }

        /// <summary>
        /// Mirrors ReadDefaults with the same option names; the second indexer argument true is
        /// passed for every option, and a null option is skipped. Returns false when no category is
        /// given.
        /// </summary>
        public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            bool bResult = true;

            Brivelin.PrilaZo.Configuration.CyConfigCategory cat = eventArgs.ConfigCategory;
            // Without a category nothing is written and false is returned.
            if (cat != null)
            {
                // Option names must match those in ReadDefaults exactly, otherwise a written value
                // is never read back.
                Brivelin.PrilaZo.Configuration.CyConfigOption parameter = cat.Options["CreateHandrail", true];
                // A null option is skipped without notice. Its value is then not stored, and a
                // later ReadDefaults falls back to the built-in value for it.
                if (parameter != null)
                    parameter.Value = mCreateHandrail;

                parameter = cat.Options["WoodenHandrail", true];
                if (parameter != null)
                    parameter.Value = mWoodenHandrail;

                parameter = cat.Options["Displacement", true];
                if (parameter != null)
                    parameter.Value = mDisplacement;

                parameter = cat.Options["Handrail", true];
                if (parameter != null)
                    parameter.Value = mHandrail;

                parameter = cat.Options["HandrailHeight", true];
                if (parameter != null)
                    parameter.Value = mHandrailHeight;

                // The enum is stored boxed as its own type, which the enum casts in ReadDefaults
                // can unbox.
                parameter = cat.Options["Handrailform", true];
                if (parameter != null)
                    parameter.Value = mHandrailform;

                parameter = cat.Options["HandrailWidth", true];
                if (parameter != null)
                    parameter.Value = mHandrailWidth;

                parameter = cat.Options["HandrailThickness", true];
                if (parameter != null)
                    parameter.Value = mHandrailThickness;

                parameter = cat.Options["Footrail", true];
                if (parameter != null)
                    parameter.Value = mFoodrail;

                parameter = cat.Options["FootrailHeight", true];
                if (parameter != null)
                    parameter.Value = mFoodrailHeight;

                parameter = cat.Options["Footrailform", true];
                if (parameter != null)
                    parameter.Value = mFoodrailform;

                parameter = cat.Options["FootrailWidth", true];
                if (parameter != null)
                    parameter.Value = mFoodrailWidth;

                parameter = cat.Options["FootrailThickness", true];
                if (parameter != null)
                    parameter.Value = mFoodrailThickness;

                parameter = cat.Options["Newelform", true];
                if (parameter != null)
                    parameter.Value = mNewelform;

                parameter = cat.Options["NewelWidth", true];
                if (parameter != null)
                    parameter.Value = mNewelWidth;

                parameter = cat.Options["NewelThickness", true];
                if (parameter != null)
                    parameter.Value = mNewelThickness;

                parameter = cat.Options["NewelDiameter", true];
                if (parameter != null)
                    parameter.Value = mNewelDiameter;

                parameter = cat.Options["NewelDisplacement", true];
                if (parameter != null)
                    parameter.Value = mNewelDisplacement;

                parameter = cat.Options["Stavesform", true];
                if (parameter != null)
                    parameter.Value = mStavesform;

                parameter = cat.Options["StavesWidth", true];
                if (parameter != null)
                    parameter.Value = mStavesWidth;

                parameter = cat.Options["StavesThickness", true];
                if (parameter != null)
                    parameter.Value = mStavesThickness;

                parameter = cat.Options["StavesDiameter", true];
                if (parameter != null)
                    parameter.Value = mStavesDiameter;

                parameter = cat.Options["StavesDistance", true];
                if (parameter != null)
                    parameter.Value = mStavesDistance;

                parameter = cat.Options["StavesDisplacement", true];
                if (parameter != null)
                    parameter.Value = mStavesDisplacement;  
            }
            else
            {
                bResult = false;
            }

            // True only means a category existed. It does not report any options that were
            // skipped.
            return bResult;
        }
        #endregion
    }
}
