/*
 * Wraps one EnevSuperstructure, a construction made of sections that hold layers with a material,
 * as element properties that can be edited in a dialog. The wrapped instance lives in the single
 * data field. Every copy, serialization, defaults and factory path reads or replaces that field.
 * Copies go through CopyValuesHelper, which hands off to the superstructure's own CopyValuesTo,
 * and serialization stores the field under the key "BAUTEIL". ReadDefaults and WriteDefaults map
 * it to and from a configuration tree whose nesting is construction, then sections, then layers,
 * then material. CreateDefault builds a construction with one section and one layer from wall,
 * roof, ceiling or floor properties, trying those types in that order.
 */
using System;

namespace Brivelin.CyAEC.Elements.Energy.Enev
{
    /// <summary>
    /// Darstellung einer EnEV-Konstruktion
    /// </summary>
    [System.Serializable]
    public class EnevSuperstructureProperties : AECProperties, Brivelin.PrilaZo.ICopyable<EnevSuperstructureProperties>, System.ICloneable, System.Runtime.Serialization.ISerializable, Brivelin.CyGUI.Base.ICyDialogPageProvider, Brivelin.CyGUI.Base.ICyDialogDefaultsProvider
    {
        /// <summary>
        /// The field initializer runs before any constructor body, so the copy constructor and
        /// CopyValuesHelper find a non-null target here. The deserializing constructor,
        /// ReadDefaults and the Data setter replace this instance, and the setter may leave it
        /// null.
        /// </summary>
        private EnevSuperstructure data = new EnevSuperstructure();

        /// <summary>
        /// Leaves data as the empty superstructure created by the field initializer.
        /// </summary>
        public EnevSuperstructureProperties(System.Type baseObjectType, int subType) :
            base(baseObjectType, subType)
        {
        }

        public EnevSuperstructureProperties(EnevSuperstructureProperties source) :
            base(source)
        {
            // Fills this object's own superstructure from the source's instead of sharing the
            // source's reference. The check source == this cannot hold inside a constructor, so
            // the copy always runs.
            CopyValuesFrom(source);
        }

        protected EnevSuperstructureProperties(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) :
            base(info, context)
        {
            // The key must match the one written in GetObjectData. A stored value that is not an
            // EnevSuperstructure yields null through the as-cast rather than an exception.
            data = info.GetValue("BAUTEIL", typeof(EnevSuperstructure)) as EnevSuperstructure;
        }

        //----- serialization ---------------------------------------------------
        public override void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        {
            base.GetObjectData(info, context);
            // Stores the superstructure after the base state, under the same key the deserializing
            // constructor reads back.
            info.AddValue("BAUTEIL", data);
        }

        //------ICloneable-------------------------------------------------------
        public override object Clone()
        {
            // Goes through the copy constructor, so the clone gets its own superstructure
            // instance, filled from this one's.
            return new EnevSuperstructureProperties(this);
        }

        //------ICopyable-------------------------------------------------------

        public virtual void CopyValuesFrom(EnevSuperstructureProperties source)
        {
            // Reference comparison: copying an object onto itself is skipped.
            if (source == this)
                return;

            // Any exception from the copy is caught and dropped, including the one from
            // dereferencing a null source inside CopyValuesHelper. The caller therefore gets no
            // signal when nothing was copied.
            try
            {
                // copy all properties
                CopyValuesHelper(source, this);
            }
            catch
            {
            }
        }

        public virtual void CopyValuesTo(EnevSuperstructureProperties destination)
        {
            // Reference comparison: copying onto the same instance is skipped.
            if (destination == this)
                return;

            // As in CopyValuesFrom, exceptions are swallowed, including the one from a null
            // destination.
            try
            {
                // copy all properties
                CopyValuesHelper(this, destination);
            }
            catch
            {
            }
        }

        /// <summary>
        /// Copies only the superstructure content and leaves base properties alone. If either
        /// side's data is null, nothing is copied and no error is raised.
        /// </summary>
        private static void CopyValuesHelper(EnevSuperstructureProperties src, EnevSuperstructureProperties dest)
        {
            if (src.data != null)
                if (dest.data != null)
                    src.data.CopyValuesTo(dest.data);
        }

        //------CopyValuesTo----------------------------------------------------

        /// <summary>
        /// Copies the data of these properties to the given CyDialogData.
        /// </summary>
        /// <param name="destination">The CyDialogData to which the data of this properties are copied.</param>
        /// <exception cref="Brivelin.CyUtil.BaseArgumentNullException">If parameter "destination" is null.</exception>
        /// <exception cref="Brivelin.CyUtil.BaseArgumentException">If parameter "destination" is not of valid type.</exception>
        public override void CopyValuesTo(Brivelin.CyGUI.Base.CyDialogData destination)
        {
            if (destination == null)
                throw new Brivelin.PrilaZo.BaseArgumentNullException("destination");

            // Same instance: nothing to copy, and the type check below is never reached.
            if (destination == this)
                return;

            EnevSuperstructureProperties p =
                destination as EnevSuperstructureProperties;

            // A CyDialogData of any other type is rejected here. Both exceptions are therefore
            // raised before anything is copied, so a failed call leaves the destination untouched.
            if (p == null)
                throw new Brivelin.PrilaZo.BaseArgumentException("Parameter \"destination\" must be of type AnalysisProperties", "destination");

            // Base values are copied first, then the superstructure, so both parts reach the
            // destination.
            base.CopyValuesTo(destination);
            CopyValuesHelper(this, p);
        }

        //------ICyDialogPageProvider-------------------------------------------

        public bool AddDialogPages(Brivelin.CyGUI.Base.CyDialogPageArgs args)
        {
            // One args object wrapping the caller's page args is passed to both events, so the
            // handlers of the adding event and of the added event work on the same instance.
            Brivelin.CyGUI.Base.AddDialogPagesEventArgs e =
                new Brivelin.CyGUI.Base.AddDialogPagesEventArgs(args);

            FireAddingDialogPages(e);
            FireAddedDialogPages(e);

            // Returns true whatever the handlers did.
            return true;
        }

        public void FireUpdataDataDialogUI()
        {
            // Public relay to the inherited FireUpdateDialogUI.
            FireUpdateDialogUI();
        }

        //------ICyDialogDefaultsProvider--------------------------------------------
        public bool ReadDefaults(Brivelin.CyGUI.Base.CyDialogDefaultsEventArgs eventArgs)
        {
            // Any failure lands in the catch, is logged and makes the method return false. One
            // example is a stored option whose value is not exactly the type unboxed below.
            try
            {
                Brivelin.PrilaZo.Configuration.CyConfigCategory cat =
                    eventArgs.ConfigCategory;

                if (cat != null)
                {
                    // Looks the category up without creating it (second argument false), unlike
                    // WriteDefaults, which creates it.
                    Brivelin.PrilaZo.Configuration.CyConfigCategory myCat =
                        cat.Categories["EnEV Konstruktion", false];

                    if (myCat != null)
                    {
                        // The old superstructure is dropped only once the construction category is
                        // found. If a later cast throws, data keeps the fields and sections filled
                        // so far.
                        data = new EnevSuperstructure();

                        //------Name-------------------------------------------------------
                        Brivelin.PrilaZo.Configuration.CyConfigOption op =
                            myCat.Options["Konstruktion", false];

                        // Each option is applied only if it exists and its value is non-null, so
                        // missing options leave the fresh superstructure's own values in place.
                        if (op != null)
                            if (op.Value != null)
                                data.Name = op.Value as string;
                        //------RseValue--------------------------------------------------
                        op = myCat.Options["Rse", false];
                        // The direct casts unbox, so the stored object must be exactly a boxed
                        // double. A boxed int or float, for example, throws InvalidCastException
                        // and ends the read.
                        if (op != null)
                            if (op.Value != null)
                                data.RseValue = (double)op.Value;
                        //------RsiValue-------------------------------------------------
                        op = myCat.Options["Rsi", false];
                        if (op != null)
                            if (op.Value != null)
                                data.RsiValue = (double)op.Value;
                        //------Type-------------------------------------------------------
                        op = myCat.Options["Type", false];
                        // The enum cast also succeeds for a boxed value of the enum's underlying
                        // integral type, because C# unboxing to an enum allows that.
                        if (op != null)
                            if (op.Value != null)
                                data.Type = (eEnevSuperstructureType)op.Value;
                        //-----UWert--------------------------------------------------
                        op = myCat.Options["U", false];
                        if (op != null)
                            if (op.Value != null)
                                data.UWert = (double)op.Value;
                        //-----ComputeU------------------------------------------------
                        op = myCat.Options["Comp_U_as", false];
                        if (op != null)
                            if (op.Value != null)
                                data.ComputeU = (EnevSuperstructure.eEnevStructureU_Value_Compute)op.Value;
                        //-----SetAutoName------------------------------------------------
                        op = myCat.Options["Auto_Name", false];
                        // Unboxes to bool, so the option must hold a boxed bool.
                        if (op != null)
                            if (op.Value != null)
                                data.SetAutoName = (bool)op.Value;

                        // Every sub-category becomes a section, whatever its name. WriteDefaults
                        // writes them as Section0, Section1 and so on, but the names are not
                        // checked here. Each section is added to the list before its options are
                        // read.
                        foreach (Brivelin.PrilaZo.Configuration.CyConfigCategory section in myCat.Categories)
                        {
                            EnevSuperLayerSection myNewSection = new EnevSuperLayerSection();
                            data.SectionList.Add(myNewSection);
                            //% Area--------------------
                            op = section.Options["Area", false];
                            if (op != null)
                                if (op.Value != null)
                                    myNewSection.Percentage = (double)op.Value;

                            // Likewise every sub-category of a section becomes a layer. For
                            // example, a section holding categories Layer0 and Layer1 gives two
                            // layers.
                            foreach (Brivelin.PrilaZo.Configuration.CyConfigCategory layer in section.Categories)
                            {
                                EnevSuperLayer myNewLayer = new EnevSuperLayer();
                                myNewSection.LayerList.Add(myNewLayer);

                                //------Thickness------------------
                                op = layer.Options["Dicke", false];

                                if (op != null)
                                    if (op.Value != null)
                                        myNewLayer.Thickness = (double)op.Value;

                                //------Tag-------------------------
                                op = layer.Options["Tag", false];

                                // Tag is stored as the raw object, with no cast, so any value type
                                // is accepted.
                                if (op != null)
                                    if (op.Value != null)
                                        myNewLayer.Tag = op.Value;

                                // Material values sit in a fixed-name sub-category of the layer.
                                // They are written into the layer's existing Material object
                                // rather than a new one, and a layer without this category keeps
                                // that object's values.
                                Brivelin.PrilaZo.Configuration.CyConfigCategory mat =
                                    layer.Categories["EnEV Baustoff", false];

                                if (mat != null)
                                {
                                    //------C----------------
                                    Brivelin.PrilaZo.Configuration.CyConfigOption opMat =
                                        mat.Options["C", false];

                                    if (opMat != null)
                                        if (opMat.Value != null)
                                        {
                                            myNewLayer.Material.C = (double)opMat.Value;
                                        }
                                    //------HatchNumber-----
                                    opMat = mat.Options["Schraffur Nr.", false];

                                    if (opMat != null)
                                        if (opMat.Value != null)
                                        {
                                            // HatchNumber needs a boxed int, unlike the
                                            // double-valued material fields around it.
                                            myNewLayer.Material.HatchNumber = (int)opMat.Value;
                                        }

                                    //------Lambda-------------------
                                    opMat = mat.Options["Lambda", false];

                                    if (opMat != null)
                                        if (opMat.Value != null)
                                        {
                                            myNewLayer.Material.Lambda = (double)opMat.Value;
                                        }
                                    //------MatName--------------------
                                    opMat = mat.Options["Name", false];

                                    if (opMat != null)
                                        if (opMat.Value != null)
                                        {
                                            myNewLayer.Material.MatName = opMat.Value as string;
                                        }
                                    //------MyMax---------------
                                    opMat = mat.Options["myMax", false];

                                    if (opMat != null)
                                        if (opMat.Value != null)
                                        {
                                            myNewLayer.Material.MyMax = (double)opMat.Value;
                                        }
                                    //------MyMin-----------------
                                    opMat = mat.Options["myMin", false];

                                    if (opMat != null)
                                        if (opMat.Value != null)
                                        {
                                            myNewLayer.Material.MyMin = (double)opMat.Value;
                                        }
                                    //------SpecificGravity--------
                                    opMat = mat.Options["specGravity", false];

                                    if (opMat != null)
                                        if (opMat.Value != null)
                                        {
                                            myNewLayer.Material.SpecificGravity = (double)opMat.Value;
                                        }
                                    //------Tag-------------------------
                                    opMat = mat.Options["Tag", false];

                                    if (opMat != null)
                                        if (opMat.Value != null)
                                        {
                                            myNewLayer.Material.Tag = opMat.Value;
                                        }
                                }
                            }
                        }
                    }
                    // Reached whenever the parent category exists, even if the construction
                    // category was missing and nothing was read.
                    return true;
                }
                // Only a null parent category returns false without an exception being thrown.
                return false;
            }
            catch (Exception exc)
            {
                // Only the stack trace is logged, not the exception message.
                Brivelin.PrilaZo.Logging.Log(this, exc.StackTrace, Brivelin.PrilaZo.LoggingType.Error);
                return false;
            }
        }

        public bool WriteDefaults(Brivelin.CyGUI.Base.CyDialogDefaultsEventArgs eventArgs)
        {
            // Mirrors ReadDefaults, with two differences: missing categories and options are
            // created (second argument true), and the method returns true even when the parent
            // category is null.
            try
            {
                Brivelin.PrilaZo.Configuration.CyConfigCategory cat = eventArgs.ConfigCategory;

                if (cat != null)
                {
                    string myCatName = "EnEV Konstruktion";

                    // Uses the same category name that ReadDefaults looks up, which keeps a
                    // written tree readable.
                    Brivelin.PrilaZo.Configuration.CyConfigCategory myCat = cat.Categories[myCatName, true];
                    if (myCat != null)
                    {
                        //------Name------------------------------------------------------
                        Brivelin.PrilaZo.Configuration.CyConfigOption op =
                            myCat.Options["Konstruktion", true];

                        // A value is replaced only when the option already holds a non-null value.
                        // The option itself is created either way by the lookup above.
                        if (op != null)
                            if (op.Value != null)
                                op.Value = data.Name;
                        //-----RseValue-------------
                        op = myCat.Options["Rse", true];
                        if (op != null)
                            if (op.Value != null)
                                op.Value = data.RseValue;
                        //-----RsiValue-------------
                        op = myCat.Options["Rsi", true];
                        if (op != null)
                            if (op.Value != null)
                                op.Value = data.RsiValue;
                        //------Type-------------------------------------------------------
                        op = myCat.Options["Type", true];
                        if (op != null)
                            if (op.Value != null)
                                op.Value = data.Type;
                        //------UWert-------------------------------------------------------
                        op = myCat.Options["U", true];
                        if (op != null)
                            if (op.Value != null)
                                op.Value = data.UWert;
                        //------ComputeU-------------------------------------------------------
                        op = myCat.Options["Comp_U_as", true];
                        if (op != null)
                            if (op.Value != null)
                                op.Value = data.ComputeU;
                        //------SetAutoName-------------------------------------------------------
                        op = myCat.Options["Auto_Name", true];
                        if (op != null)
                            if (op.Value != null)
                                op.Value = data.SetAutoName;

                        // Counter that names the section categories. Three sections, for example,
                        // are written as Section0, Section1 and Section2.
                        int iSection = 0;
                        foreach (EnevSuperLayerSection section in data.SectionList)
                        {
                            string myCatSection = "Section" + iSection.ToString();
                            // Incremented before the null check below, so a section whose category
                            // lookup returns null still uses up its number.
                            ++iSection;
                            Brivelin.PrilaZo.Configuration.CyConfigCategory myCatNewSection =
                                myCat.Categories[myCatSection, true];

                            if(myCatNewSection!=null)
                            {
                                op = myCatNewSection.Options["Area", true];
                                if (op != null)
                                    if (op.Value != null)
                                        op.Value = section.Percentage;

                                // Layer numbering restarts at 0 in every section, so Layer0 exists
                                // once per section and the names are unique only within one
                                // section.
                                int iLayer = 0;
                                foreach (EnevSuperLayer layer in section.LayerList)
                                {
                                    string myCatLayer = "Layer" + iLayer.ToString();
                                    ++iLayer;

                                    Brivelin.PrilaZo.Configuration.CyConfigCategory myCatNewLayer =
                                        myCatNewSection.Categories[myCatLayer, true];

                                    if( myCatNewLayer!=null)
                                    {
                                        op = myCatNewLayer.Options["Dicke", true];
                                        if (op != null)
                                            if (op.Value != null)
                                                op.Value = layer.Thickness;

                                        op = myCatNewLayer.Options["Tag", true];
                                        if (op != null)
                                            if (op.Value != null)
                                                op.Value = layer.Tag;


                                        // Material values go into a fixed-name sub-category,
                                        // matching the name ReadDefaults looks up inside each
                                        // layer.
                                        Brivelin.PrilaZo.Configuration.CyConfigCategory myCatNewMaterial =
                        myCatNewLayer.Categories["EnEV Baustoff", true];

                                        if (myCatNewMaterial != null)
                                        {
                                            op = myCatNewMaterial.Options["C", true];
                                            if (op != null)
                                                if (op.Value != null)
                                                    op.Value = layer.Material.C;

                                            // Option names match ReadDefaults key for key, which
                                            // is what lets a written tree be read back.
                                            op = myCatNewMaterial.Options["Schraffur Nr.", true];
                                            if (op != null)
                                                if (op.Value != null)
                                                    op.Value = layer.Material.HatchNumber;
                                       
                                            op = myCatNewMaterial.Options["Lambda", true];
                                            if (op != null)
                                                if (op.Value != null)
                                                    op.Value = layer.Material.Lambda;
                                            op = myCatNewMaterial.Options["Name", true];
                                            if (op != null)
                                                if (op.Value != null)
                                                    op.Value = layer.Material.MatName;
                                            op = myCatNewMaterial.Options["myMax", true];
                                            if (op != null)
                                                if (op.Value != null)
                                                    op.Value = layer.Material.MyMax;
                                            op = myCatNewMaterial.Options["myMin", true];
                                            if (op != null)
                                                if (op.Value != null)
                                                    op.Value = layer.Material.MyMin;
                                            op = myCatNewMaterial.Options["specGravity", true];
                                            if (op != null)
                                                if (op.Value != null)
                                                    op.Value = layer.Material.SpecificGravity;
                                            op = myCatNewMaterial.Options["Tag", true];
                                            if (op != null)
                                                if (op.Value != null)
                                                    op.Value = layer.Material.Tag;
                                        }
                                    }
                                }
                            }
                            
                        }
                    }
                }
                // Also reached when the parent category is null and nothing was written.
                return true;
            }
            catch (Exception exc)
            {
                // Logs only the stack trace and reports failure. Options written before the
                // exception stay written.
                Brivelin.PrilaZo.Logging.Log(this, exc.StackTrace, Brivelin.PrilaZo.LoggingType.Error);
                return false;
            }

        }

        //------Create Default----------------------------------------------------

        /// <summary>
        /// creates an EnevSuperstructure
        /// </summary>
        /// <returns>Current Properties.</returns>
        public static EnevSuperstructureProperties CreateDefault(Brivelin.CyCore.BaseProperties props)
        {
            // Returns the properties for the first element type that props matches, or null if
            // props is null, matches none of them or anything throws.
            try
            {
                if (props == null)
                    return null;

                // The new properties take their base object type and subtype from props, and their
                // data starts empty. In each call below, the as-cast fixes the argument's static
                // type and so selects the overload. When props is not of that type the cast yields
                // null, that overload returns false, and the next type is tried.
                EnevSuperstructureProperties returnvalue =
                    new EnevSuperstructureProperties(props.BaseObjectType, props.BaseObjectSubType);

                //-------BaseWallProperties-------------------------------
                if (returnvalue.CreateDefaultData(props as Brivelin.CyAEC.Elements.Wall.BaseWallProperties))
                {
                    return returnvalue;
                }

                //-------RoofStyleProperties-----------------------------

                if (returnvalue.CreateDefaultData(props as Brivelin.CyAEC.Elements.Roof.RoofStyleProperties))
                {
                    return returnvalue;
                }

                //-------BaseCeilingProperties-----------------------------
                if (returnvalue.CreateDefaultData(props as Brivelin.CyAEC.Elements.Ceiling.BaseCeilingProperties))
                {
                    return returnvalue;
                }

                //-------BaseFloorProperties-----------------------------
                if (returnvalue.CreateDefaultData(props as Brivelin.CyAEC.Elements.Floor.BaseFloorProperties))
                {
                    return returnvalue;
                }

                // props matched none of the four types, so the constructed properties are
                // discarded.
                return null;
            }
            catch (Exception exc)
            {
                // The method is static, so null is logged as the source object.
                Brivelin.PrilaZo.Logging.Log(null, exc.StackTrace, Brivelin.PrilaZo.LoggingType.Error);
                return null;
            }
        }

        public bool CreateDefaultData(Brivelin.CyCore.BaseProperties p)
        {
            try
            {
                return false;
            }
            catch (Exception exc)
            {
                Brivelin.PrilaZo.Logging.Log(this, exc.StackTrace, Brivelin.PrilaZo.LoggingType.Error);
                return false;
            }
        }

        /// <summary>
        /// Appends one section with Percentage 100 and one layer as thick as the wall. The layer's
        /// material is copied from the wall's material at index 2 when that entry exists, and the
        /// construction is named after the resulting material.
        /// </summary>
        public bool CreateDefaultData(
            Brivelin.CyAEC.Elements.Wall.BaseWallProperties wp
            )
        {
            try
            {
                // A null wall, for example from a failed as-cast in CreateDefault, returns false
                // so that the caller tries the next type.
                if (wp == null)
                    return false;

                //add Section
                EnevSuperLayerSection myNewSection =
                    new EnevSuperLayerSection();

                myNewSection.Percentage = 100;
                EnevSuperLayer myNewSuperLayer = new EnevSuperLayer();
                myNewSuperLayer.Thickness = wp.Thickness;
                EnevMaterial emyMaterial = new EnevMaterial();
                if (wp.Materials != null)
                {
                    //--------get InsulationLayer---------
                    if (wp.Materials[2] != null)
                        emyMaterial.CopyFromIAECMaterial(wp.Materials[2]);
                }
                // The name is taken from the material even when nothing was copied, in which case
                // it is whatever a new EnevMaterial holds.
                data.Name = emyMaterial.MatName;
                myNewSuperLayer.Material = emyMaterial;
                myNewSection.LayerList.Add(myNewSuperLayer);
                // Added, not assigned: an existing section list is extended, so calling this twice
                // leaves two sections.
                data.SectionList.Add(myNewSection);
                return true;
            }
            catch (Exception exc)
            {
                Brivelin.PrilaZo.Logging.Log(this, exc.StackTrace, Brivelin.PrilaZo.LoggingType.Error);
                return false;
            }
        }

        /// <summary>
        /// Beyond the null check, the roof's own values are not read. The result is one section
        /// with one layer of fixed thickness 0.2 and fixed material values under a localized
        /// default name.
        /// </summary>
        bool CreateDefaultData(
            Brivelin.CyAEC.Elements.Roof.RoofStyleProperties rsp
            )
        {
            try
            {
                if (rsp == null)
                    return false;

                //add Section
                EnevSuperLayerSection myNewSection =
                    new EnevSuperLayerSection();

                myNewSection.Percentage = 100;
                EnevSuperLayer myNewSuperLayer = new EnevSuperLayer();
                myNewSuperLayer.Thickness = 0.2;
                EnevMaterial emyMaterial = new EnevMaterial();

                // The name comes from a resource string and is reused below as the construction
                // name.
                emyMaterial.MatName = ResourceHelper.GetString("s_InsulationTextDefault");
                emyMaterial.C = 1.0;
                emyMaterial.Lambda = 0.035;
                emyMaterial.MyMax = 1.0;
                emyMaterial.MyMin = 1.0;
                emyMaterial.SpecificGravity = 125.0;

                // The layer's material is replaced by this new object, unlike
                // CreateFromBaseLayoutProperties, which fills the layer's existing material.
                myNewSuperLayer.Material = emyMaterial;
                myNewSection.LayerList.Add(myNewSuperLayer);
                data.Name = emyMaterial.MatName;
                data.SectionList.Add(myNewSection);
                return true;
            }
            catch (Exception exc)
            {
                Brivelin.PrilaZo.Logging.Log(this, exc.StackTrace, Brivelin.PrilaZo.LoggingType.Error);
                return false;
            }
        }

        EnevMaterial CreateDefaultMaterial(Brivelin.CyAEC.Materials.AECMaterial cm)
        {
            EnevMaterial em = new EnevMaterial();
            try
            {
                if (cm != null as Brivelin.CyAEC.Materials.AECMaterial)
                {
                    em.MatName = cm.Name;
                    em.C = cm.SpecificThermalCapacity;
                    em.Lambda = cm.ThermalConductivity;
                    em.MyMax = cm.DiffusionResistanceMax;
                    em.MyMin = cm.DiffusionResistanceMin;
                    em.SpecificGravity = cm.WeightDensity;
                }
                return em;
            }
            catch (Exception exc)
            {
                Brivelin.PrilaZo.Logging.Log(this, exc.StackTrace, Brivelin.PrilaZo.LoggingType.Error);
                return em;
            }
        }

        /// <summary>
        /// Same shape as the wall case, but the thickness and the six material values come field by
        /// field from the ceiling's single Material.
        /// </summary>
        bool CreateDefaultData(Brivelin.CyAEC.Elements.Ceiling.BaseCeilingProperties cc)
        {
            try
            {
                if (cc == null)
                    return false;

                //add Section
                EnevSuperLayerSection myNewSection =
                    new EnevSuperLayerSection();

                myNewSection.Percentage = 100;
                EnevSuperLayer myNewSuperLayer = new EnevSuperLayer();
                myNewSuperLayer.Thickness = cc.Thickness;
                EnevMaterial emyMaterial = new EnevMaterial();
                // Without a material, the layer keeps a new EnevMaterial's values and the
                // construction name is taken from it.
                if (cc.Material != null)
                {
                    emyMaterial.MatName = cc.Material.Name;
                    emyMaterial.C = cc.Material.SpecificThermalCapacity;
                    emyMaterial.Lambda = cc.Material.ThermalConductivity;
                    emyMaterial.MyMax = cc.Material.DiffusionResistanceMax;
                    emyMaterial.MyMin = cc.Material.DiffusionResistanceMin;
                    emyMaterial.SpecificGravity = cc.Material.WeightDensity;
                }
                data.Name = emyMaterial.MatName;
                myNewSuperLayer.Material = emyMaterial;
                myNewSection.LayerList.Add(myNewSuperLayer);
                // Appends to the existing section list, as in the wall case.
                data.SectionList.Add(myNewSection);
                return true;
            }
            catch (Exception exc)
            {
                Brivelin.PrilaZo.Logging.Log(this, exc.StackTrace, Brivelin.PrilaZo.LoggingType.Error);
                return false;
            }
        }

        /// <summary>
        /// Identical to the ceiling case, reading the floor's Thickness and Material instead.
        /// </summary>
        bool CreateDefaultData(Brivelin.CyAEC.Elements.Floor.BaseFloorProperties cf)
        {
            try
            {
                if (cf == null)
                    return false;

                //add Section
                EnevSuperLayerSection myNewSection =
                    new EnevSuperLayerSection();

                myNewSection.Percentage = 100;
                EnevSuperLayer myNewSuperLayer = new EnevSuperLayer();
                myNewSuperLayer.Thickness = cf.Thickness;
                EnevMaterial emyMaterial = new EnevMaterial();
                // Without a material, the layer keeps a new EnevMaterial's values and the
                // construction is named from it.
                if (cf.Material != null)
                {
                    emyMaterial.MatName = cf.Material.Name;
                    emyMaterial.C = cf.Material.SpecificThermalCapacity;
                    emyMaterial.Lambda = cf.Material.ThermalConductivity;
                    emyMaterial.MyMax = cf.Material.DiffusionResistanceMax;
                    emyMaterial.MyMin = cf.Material.DiffusionResistanceMin;
                    emyMaterial.SpecificGravity = cf.Material.WeightDensity;
                }
                data.Name = emyMaterial.MatName;
                myNewSuperLayer.Material = emyMaterial;
                myNewSection.LayerList.Add(myNewSuperLayer);
                data.SectionList.Add(myNewSection);
                return true;
            }
            catch (Exception exc)
            {
                Brivelin.PrilaZo.Logging.Log(this, exc.StackTrace, Brivelin.PrilaZo.LoggingType.Error);
                return false;
            }
        }

        //------CreateFromBaseLayoutProperties----------------------------------------------------

        public bool CreateFromBaseLayoutProperties(Brivelin.CyAEC.Elements.Layer.BaseLayoutProperties src)
        {
            try
            {
                // Unlike the CreateDefaultData overloads, this replaces the section list. The list
                // is cleared before src is used, so a failure such as a null src still leaves it
                // empty.
                data.SectionList.Clear();
                // With no layers, the result is zero sections and the method still returns true.
                if (src.Layers.Count > 0)
                {
                    //add Section
                    EnevSuperLayerSection myNewSection =
                        new EnevSuperLayerSection();

                    myNewSection.Percentage = 100;
                    //Add Layers
                    int iCount = 0;
                    // Materials is indexed in step with Layers through iCount, so layer i gets
                    // material i. For example, the third layer reads Materials[2].
                    foreach (Brivelin.CyAEC.Elements.BaseLayer layer in src.Layers)
                    {
                        EnevSuperLayer myNewSuperLayer = new EnevSuperLayer();

                        if (src.Materials[iCount] != null)
                        {
                            Brivelin.CyAEC.Materials.AECMaterial myMaterial =
                                src.Materials[iCount] as Brivelin.CyAEC.Materials.AECMaterial;
                            // Fills the layer's existing Material object instead of assigning a
                            // new one.
                            myNewSuperLayer.Material.CopyFromIAECMaterial(myMaterial);
                        }

                        // The source layer's width becomes the thickness of the energy layer.
                        myNewSuperLayer.Thickness = layer.Width;

                        myNewSection.LayerList.Add(myNewSuperLayer);
                        // Incremented after each layer so the index stays aligned with the next
                        // layer.
                        ++iCount;
                    }
                    // All layers go into this one section at Percentage 100.
                    data.SectionList.Add(myNewSection);
                }
                return true;
            }
            catch (Exception exc)
            {
                Brivelin.PrilaZo.Logging.Log(this, exc.StackTrace, Brivelin.PrilaZo.LoggingType.Error);
                return false;
            }
        }

        //------Interface Data----------------------------------------------------

        internal void FireInternUpdateDialogUI()
        {
            // Passes null to FireUpdateDialog, whereas the public relay above calls
            // FireUpdateDialogUI.
            FireUpdateDialog(null);
        }

        /// <summary>
        /// The getter and setter work on the reference itself. Setting shares the given instance
        /// with the caller, and a null value makes CopyValuesHelper skip the data.
        /// </summary>
        [Brivelin.PrilaZo.Attributes.AssignablePropertyAttribute(typeof(ResourceHelper), "strEnEVSuperStructure", Brivelin.PrilaZo.Attributes.AssignablePropertyType.Reference)]
        public EnevSuperstructure Data
        {
            get
            {
                return data;
            }
            set
            {
                data = value;
            }
        }
    }
}
