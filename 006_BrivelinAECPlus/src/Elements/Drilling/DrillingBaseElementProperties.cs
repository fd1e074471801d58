/*
 * Holds the dialog-editable settings of a drilling on top of BaseNcJointProperties: a hole
 * diameter, an optional depth limit with a maximum and a minimum depth, and an optional depression
 * with its positions, diameter and depth. The same eight fields travel through paths that must be
 * kept in step: the serialization constructor and GetObjectData, the static CopyValuesTo helper
 * behind cloning and dialog copying, and ReadDefaults/WriteDefaults against a configuration
 * category, all under the same keys. The class also serves the property dialog's 3D preview,
 * keeping the preview control and a DrillingBaseElement displayed in it. When no material exists
 * it creates a single default material.
 */
using System;
using System.Runtime.Serialization;
using Brivelin.CyAEC.Elements;
using Brivelin.CyCore;
using Brivelin.CyGUI.Base;
using Brivelin.CyNcStruct;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.PrilaZo.Configuration;
using Brivelin.Preview;
using Infragistics.Win;
using Brivelin.CyMath;
using System.Windows.Forms;
using Brivelin.AECPlus.Elements.Beams;
using Brivelin.CyAEC.Materials;
using Brivelin.CySolid;

namespace Brivelin.AECPlus.Elements.Drilling
{
    /// <summary>
    /// Adding a field means touching the serialization pair, the static CopyValuesTo helper and,
    /// for a user default, both ReadDefaults and WriteDefaults, each under one key.
    /// </summary>
    [Serializable]
    public class DrillingBaseElementProperties : BaseNcJointProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider, ICyDialogPreviewProvider
    {
        /// <summary>
        /// These initial values match the fallbacks in ReadDefaults: diameter 0.01, depression
        /// diameter 0.03 and depth 0.02, depressionPositions both, both switches false and both
        /// depths 0.
        /// </summary>
        private double drillingDiameter = 0.01;

        private bool withDrillingDepthLimit;
        private double drillingDepth;
        private double drillingMinDepth;

        private bool withDepression;                                              // mit Vertiefung
        private ePostionType depressionPositions = ePostionType.both;             // Positionierung der Vertiefung
        private double depressionDiameter = 0.03;
        private double depressionDepth = 0.02;

        /// <summary>
        /// Preview state only: neither field is serialized or copied by CopyValuesTo, so a clone or
        /// a copied object starts without a preview control or preview object.
        /// </summary>
        private BrivelinPreview preview3D = null;
        private DrillingBaseElement previewObject = null;

        /*----------------------------------------------------------------------
	     * Constructor
	     *--------------------------------------------------------------------*/
        /// <summary>
        /// ctor 1
        /// </summary>
        /// <param name="baseObjectType"></param>
        /// <param name="subType"></param>
        /// <param name="createDefaultMaterials"></param>
        public DrillingBaseElementProperties(Type baseObjectType, int subType, bool createDefaultMaterials)
            : base(baseObjectType, subType, createDefaultMaterials)
        {
            // A default material is added only on request; otherwise this constructor adds no
            // material.
            if (createDefaultMaterials)
            {
                CreateDefaultMaterials();
            }
        }

        /// <summary>
        /// Copy-ctor 
        /// </summary>
        /// <param name="source"></param>
        public DrillingBaseElementProperties(DrillingBaseElementProperties source)
            : base(source)
        {
            // CopyValuesFrom is virtual, so an override in a derived class runs here, before that
            // derived class's own constructor body has run.
            CopyValuesFrom(source);
        }

        #region SERIALIZATION
        /// <summary>
        /// Reads each field under the same key GetObjectData writes; GetValue throws a
        /// SerializationException for a missing key, so a stream lacking any of these eight entries
        /// cannot be loaded.
        /// </summary>
        protected DrillingBaseElementProperties(SerializationInfo info, StreamingContext context)
        : base(info, context)
        {
            drillingDiameter = (double)info.GetValue("drillingDiameter", typeof(double));

            withDrillingDepthLimit = (bool)info.GetValue("withDrillingDepthLimit", typeof(bool));
            drillingDepth = (double)info.GetValue("drillingDepth", typeof(double));
            drillingMinDepth = (double)info.GetValue("drillingMinDepth", typeof(double));

            withDepression = (bool)info.GetValue("withDepression", typeof(bool));
            depressionPositions = (ePostionType)info.GetValue("depressionPositions", typeof(ePostionType));
            depressionDiameter = (double)info.GetValue("depressionDiameter", typeof(double));
            depressionDepth = (double)info.GetValue("depressionDepth", typeof(double));
        }

        /// <summary>
        /// The base data is written first; the keys here must stay identical to those read in the
        /// serialization constructor.
        /// </summary>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);

            info.AddValue("drillingDiameter", this.drillingDiameter);

            info.AddValue("withDrillingDepthLimit", this.withDrillingDepthLimit);
            info.AddValue("drillingDepth", this.drillingDepth);
            info.AddValue("drillingMinDepth", this.drillingMinDepth);


            info.AddValue("withDepression", this.withDepression);
            info.AddValue("depressionPositions", this.depressionPositions);
            info.AddValue("depressionDiameter", this.depressionDiameter);
            info.AddValue("depressionDepth", this.depressionDepth);
        }

        #endregion

        #region ICloneable Members

        /// <summary>
        /// Goes through the copy constructor, so the clone carries the base values and the eight
        /// drilling fields but no preview state.
        /// </summary>
        public override object Clone()
        {
            return new DrillingBaseElementProperties(this);
        }

        #endregion

        #region Internal Functions

        /// <summary>
        /// Copies the eight drilling fields from source into thisProps; the destination comes
        /// first, so CopyValuesTo(d, this) pushes values and CopyValuesTo(this, s) pulls them.
        /// </summary>
        private static void CopyValuesTo(DrillingBaseElementProperties thisProps, DrillingBaseElementProperties source)
        {
            // fill member variables from source object
            thisProps.drillingDiameter = source.drillingDiameter;

            thisProps.withDrillingDepthLimit = source.withDrillingDepthLimit;
            thisProps.drillingDepth = source.drillingDepth;
            thisProps.drillingMinDepth = source.drillingMinDepth;

            thisProps.withDepression = source.withDepression;
            thisProps.depressionPositions = source.depressionPositions;
            thisProps.depressionDiameter = source.depressionDiameter;
            thisProps.depressionDepth = source.depressionDepth;
        }

        #endregion

        #region ICyDialogData Members

        /// <summary>
        /// Pushes this object's values into destination: null throws, copying onto itself returns
        /// at once, and every check runs before anything is written, so a rejected destination is
        /// left untouched; base members are copied before the drilling fields.
        /// </summary>
        public override void CopyValuesTo(CyDialogData destination)
        {
            if (destination == null)
                throw new BaseArgumentNullException("destination"); 

            if (destination == this)
                return;

            // A destination of a different type yields null and is rejected by the null check.
            DrillingBaseElementProperties d = destination as DrillingBaseElementProperties;
            if (d == null)
                throw new BaseArgumentException( "Drilling_Exception_TypeMismatch", "destination" ); 

            // let base class copy its values to destination
            base.CopyValuesTo(destination);

            // fill member variables to destination object 
            CopyValuesTo(d, this);
        }

        /// <summary>
        /// Mirror of CopyValuesTo that pulls from source, with the same null, self and type checks
        /// run before any field changes.
        /// </summary>
        public override void CopyValuesFrom(CyDialogData source)
        {
            if (source == null)
                throw new BaseArgumentNullException("source"); 

            if (source == this)
                return;

            DrillingBaseElementProperties s = source as DrillingBaseElementProperties;
            if (s == null)
                throw new BaseArgumentException( "Drilling_Exception_TypeMismatch", "source" ); 

            // let base class copy the source's members
            base.CopyValuesFrom(source);

            // fill member variables from source object
            CopyValuesTo(this, s);
        }

        #endregion

        #region ICyDialogPageProvider Member

        /*--------------------------------------------------------------------*
         * method:  AddDialogPages
         *--------------------------------------------------------------------*/
        /// <summary>
        /// Erzeugt die Dialog-Seite des CyDialogForms
        /// </summary>
        /// <param name="args"></param>
        /// <returns></returns>
        public bool AddDialogPages(CyDialogPageArgs args)
        {
            // Adds no page of its own: it only raises the adding and added events with the same
            // args object, so any pages come from the event handlers, and it always returns true.
            AddDialogPagesEventArgs eventArgs = new AddDialogPagesEventArgs(args);
            base.FireAddingDialogPages(eventArgs);

            base.FireAddedDialogPages(eventArgs);

            return true;
        }
        #endregion

        #region ICyDialogDefaultsProvider Members
        /*----------------------------------------------------------------------
         * ReadDefaults
         *--------------------------------------------------------------------*/
        /// <summary>
        /// ReadDefaults
        /// </summary>
        /// <param name="eventArgs"></param>
        /// <returns></returns>
        public override bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            bool returnValue = base.ReadDefaults(eventArgs);

            bool result = true;

            // With no configuration category every field keeps its current value and false is
            // returned, while the material check further down still runs.
            CyConfigCategory configCategory = eventArgs.ConfigCategory;
            if (configCategory != null)
            {
                // Each option is read under the same key WriteDefaults uses; a missing option or a
                // null value resets the field to its built-in default rather than keeping the
                // current one, so an absent drillingDiameter option gives 0.010. A value of a
                // different type makes the unboxing cast throw, and this method does not catch it.
                CyConfigOption option = configCategory.Options[ "drillingDiameter" ];
                if( option != null && option.Value != null )
                    this.drillingDiameter = (double)option.Value;
                else
                    this.drillingDiameter = 0.010;


                option = configCategory.Options[ "withDrillingDepthLimit" ];
                if( option != null && option.Value != null )
                    this.withDrillingDepthLimit = (bool)option.Value;
                else
                    this.withDrillingDepthLimit = false;

                option = configCategory.Options[ "drillingDepth" ];
                if( option != null && option.Value != null )
                    this.drillingDepth = (double)option.Value;
                else
                    this.drillingDepth = 0.000;

                option = configCategory.Options[ "drillingMinDepth" ];
                if( option != null && option.Value != null )
                    this.drillingMinDepth = (double)option.Value;
                else
                    this.drillingMinDepth = 0.000;
                

                option = configCategory.Options[ "withDepression" ];
                if( option != null && option.Value != null )
                    this.withDepression = (bool)option.Value;
                else
                    this.withDepression = false;
                

                option = configCategory.Options[ "depressionPositions" ];
                // The stored value is unboxed straight to ePostionType, so it has to be held as
                // that enum, the way WriteDefaults writes it.
                if( option != null && option.Value != null )
                    this.depressionPositions = (ePostionType)option.Value;
                else
                    this.depressionPositions = ePostionType.both;

                option = configCategory.Options[ "depressionDiameter" ];
                if( option != null && option.Value != null )
                    this.depressionDiameter = (double)option.Value;
                else
                    this.depressionDiameter = 0.030;

                option = configCategory.Options[ "depressionDepth" ];
                if( option != null && option.Value != null )
                    this.depressionDepth = (double)option.Value;
                else
                    this.depressionDepth = 0.020;
            }
            else
                result = false;         

            // wenn Materialien nicht vorhanden sind, Default-Material erstellen
            if (this.materials.Count == 0)
                CreateDefaultMaterials();

            // False only when the category was null; missing single options still count as
            // success.
            return result;
        }

        /*----------------------------------------------------------------------*
         * WriteDefaults -> ReadDefaults()
         *--------------------------------------------------------------------*/
        /// <summary>
        /// WriteDefaults
        /// </summary>
        /// <param name="eventArgs"></param>
        /// <returns></returns>
        public override bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            bool returnValue = base.WriteDefaults(eventArgs);

            bool result = true;

            // Without a category nothing is written and false is returned.
            CyConfigCategory configCategory = eventArgs.ConfigCategory;
            if (configCategory != null)
            {
                // Options are created if absent, and the current value is written to each one.
                CyConfigOption option = configCategory.Options[ "drillingDiameter", true ];
                if( option != null )
                    option.Value = this.drillingDiameter;


                option = configCategory.Options[ "withDrillingDepthLimit", true ];
                if( option != null )
                    option.Value = this.withDrillingDepthLimit;
                
                option = configCategory.Options[ "drillingDepth", true ];
                if( option != null )
                    option.Value = this.drillingDepth;

                option = configCategory.Options[ "drillingMinDepth", true ];
                if( option != null )
                    option.Value = this.drillingMinDepth;
                

                option = configCategory.Options[ "withDepression", true ];;
                if( option != null )
                    option.Value = this.withDepression;

                option = configCategory.Options[ "depressionPositions", true ];
                if( option != null )
                    option.Value = this.depressionPositions;

                option = configCategory.Options[ "depressionDiameter", true ];
                if( option != null )
                    option.Value = this.depressionDiameter;

                option = configCategory.Options[ "depressionDepth", true ];
                if( option != null )
                    option.Value = this.depressionDepth;
            }
            else
                result = false;
            
            return result;
        }
        #endregion Default-Settings

        #region ICyDialogPreview Member
            /// <summary>
            /// Both preview methods return without effect while this is null, so it has to be set
            /// before they are called.
            /// </summary>
            public BrivelinPreview Preview3D
            {
                get
                {
                    return preview3D;
                }
                set
                {
                    preview3D = value;
                }
            }

            /// <summary>
            /// Stays null until CreatePreviewObject or UpdatePreviewObject has created or adopted
            /// an element.
            /// </summary>
            public object PreviewObject
            {
                get
                {
                    return previewObject;
                }
            }

            /// <summary>
            /// On the first call it builds previewObject with the copy constructor from the owning
            /// DrillingBaseElement and tags the preview control with it. Every call then replaces
            /// the scene content with a new visualization of that element and calls ShowAll.
            /// </summary>
            public void CreatePreviewObject()
            {
                if (preview3D != null)
                {
                    if (previewObject == null)
                    {
                        previewObject = new DrillingBaseElement((this.Parent as DrillingBaseElement));
                        if (previewObject == null)
                        {
                            previewObject = new DrillingBaseElement(null, this);
                        }
                        preview3D.Tag = previewObject;
                    }

                    // The scene is cleared first so repeated calls do not pile up visualizations.
                    preview3D.Scene.ClearScene();
                    preview3D.Scene.AddObject(previewObject.CreateVisualizationObject());
                    preview3D.ShowAll();
                }
            }

            /// <summary>
            /// Unlike CreatePreviewObject, the first call adopts the Parent element itself and not
            /// a copy, so later ApplyDataToObject calls change that element; without a
            /// DrillingBaseElement parent, a new element is built from these properties.
            /// </summary>
            public void UpdatePreviewObject(CyDialogChangeEventArgs eventArgs)
            {
                try
                {
                    if (preview3D != null)
                    {
                        // 1) Erstes Öffnen des PropertyDialogs: Vorschau wird noch nicht upgedatet, da noch das !!echte!! Element jetzt in der Vorschau angezeigt
                        // wird, dieses aber noch nicht geändert wurde
                        if (previewObject == null)
                        {
                            previewObject = this.Parent as DrillingBaseElement; // falls noch kein Vorschau-Objekt geladen ist, dann Parent nutzen
                            if (previewObject == null) // auch kein Parent vorhanden, dann Element so erzeugen
                                previewObject = new DrillingBaseElement(null, this);
                            preview3D.Tag = previewObject;
                        }
                        // 2) Dialog ist wieder geöffnet: ungeändertes Element in der Vorschau wird geändert, um als aktualisierte Vorschau angezeigt zu werden.

                        else
                        {
                            // Later calls push the current dialog values into the existing preview
                            // element.
                            bool res = previewObject.ApplyDataToObject(this, eventArgs); // Änderungen aktualisieren
                        }

                        // Both branches end by replacing the scene content with a new
                        // visualization of previewObject and redrawing it.
                        preview3D.Scene.ClearScene();
                        preview3D.Scene.AddObject(previewObject.CreateVisualizationObject());
                        preview3D.Refresh();
                    }
                }
                catch (Exception e)
                {
                    // Any failure while updating the preview is caught here and neither rethrown
                    // nor logged.
                    e.ToString();
                }
            }
        #endregion

        #region Public Functions

        #endregion

        #region Properties
        /*----------------------------------------------------------------------
         * DrillingDiameter
         *--------------------------------------------------------------------*/
        /// <summary>
        /// Property liefert den DrillingDiameter
        /// </summary>
        public double DrillingDiameter
        {
            // The accessors do no range checks, so zero or negative diameters and depths are
            // stored as given.
            get { return drillingDiameter; }
            set { drillingDiameter = value; }
        }

        /*----------------------------------------------------------------------
         * WithDrillingDepthLimit
         *--------------------------------------------------------------------*/
        /// <summary>
        /// Property liefert die WithDrillingDepthLimit
        /// </summary>
        public bool WithDrillingDepthLimit
        {
            get { return withDrillingDepthLimit; }
            set { withDrillingDepthLimit = value; }
        }

        /*----------------------------------------------------------------------
         * DrillingDepth
         *--------------------------------------------------------------------*/
        /// <summary>
        /// Property liefert die DrillingDepth
        /// </summary>
        public double DrillingDepth
        {
            get { return drillingDepth; }
            set { drillingDepth = value; }
        }

        /*----------------------------------------------------------------------
         * DrillingMinDepth
         *--------------------------------------------------------------------*/
        /// <summary>
        /// Property liefert die DrillingMinDepth
        /// </summary>
        public double DrillingMinDepth
        {
            // Stored independently of DrillingDepth; no relation between the two is enforced here.
            get { return drillingMinDepth; }
            set { drillingMinDepth = value; }
        }

        /*----------------------------------------------------------------------
         * WithDepression
         *--------------------------------------------------------------------*/
        /// <summary>
        /// Property liefert die WithDepression
        /// </summary>
        public bool WithDepression
        {
            get { return withDepression; }
            set { withDepression = value; }
        }

        /*----------------------------------------------------------------------
         * DepressionPositions
         *--------------------------------------------------------------------*/
        /// <summary>
        /// Property liefert die DepressionPositions
        /// </summary>
        public ePostionType DepressionPositions
        {
            // Any ePostionType value is accepted; the initial value and the ReadDefaults fallback
            // are both ePostionType.both.
            get { return depressionPositions; }
            set { depressionPositions = value; }
        }

        /*----------------------------------------------------------------------
         * DepressionDiameter
         *--------------------------------------------------------------------*/
        /// <summary>
        /// Property liefert die DepressionDiameter
        /// </summary>
        public double DepressionDiameter
        {
            get { return depressionDiameter; }
            set { depressionDiameter = value; }
        }

        /*----------------------------------------------------------------------
         * DepressionDepth
         *--------------------------------------------------------------------*/
        /// <summary>
        /// Property liefert die DepressionDepth
        /// </summary>
        public double DepressionDepth
        {
            get { return depressionDepth; }
            set { depressionDepth = value; }
        }
        #endregion

        /*----------------------------------------------------------------------*
         * CreateDefaultMaterials
         *--------------------------------------------------------------------*/
        /// <summary>
        /// Erzeugt das Standard-Material der Bohrung
        /// </summary>
        public override void CreateDefaultMaterials()
        {
            // Existing materials are disposed and removed first, so a repeated call replaces the
            // list with at most one default material instead of appending.
            if (materials.Count > 0)
            {
                materials.DisposeVisuMaterials();
                materials.Clear();
            }

                //------------- Standard-Material anlegen
                string matName = ResourceHelper.GetString("frmMaterials_Default");
				// The material is named from the frmMaterials_Default resource; if the database
				// returns null the list stays empty, and ReadDefaults calls this again the next
				// time it finds no materials.
				AECMaterial m = Brivelin.CyAEC.AECManager.MaterialDatabase.CreateMaterial(matName, false, true);

                if (m != null)
                    materials.Add(m);
        }
    }
}
