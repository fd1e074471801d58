using System;
using System.Drawing;
using System.Runtime.Serialization;

using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CySolid;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyAEC.Elements;

namespace Brivelin.CyAEC
{
    /// <summary>
    /// View dialog specific properties for appearance and drawing of elements.
    /// </summary>
    /// <summary xml:lang="de">
    /// Spezifische Ansichtsdialog-Eigenschaften für die Darstellung 
    /// und das Zeichnen von Elementen.
    /// </summary>
    [Serializable()]
    public class ViewAECProperties
      : BaseProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider
    {
        #region Construction and Destruction

        private bool disposed;

        /// <summary>
        /// Creates the view dialog properties for the View2D object.
        /// </summary>
        /// <summary xml:lang="de">
        /// Versotzen des Ansichtsdialog für die View2D-Objekt.
        /// </summary>
        public ViewAECProperties()
          : this(typeof(BView2D), 0)
        {

        }

        /// <summary>
        /// Creates the view dialog properties for the specfied View-object.
        /// </summary>
        /// <param name="baseObjectType">The object type of the View object.</param>
        /// <param name="subType">The sub type of the View object.
        /// If 0 the sub type is determeined by the base object type.</param>
        /// <summary xml:lang="de">
        /// Versotzen des Ansichtsdialogs für die View-Objekt.
        /// </summary>
        /// <param name="baseObjectType">Der Objekttyp des View-Objekts.</param>
        /// <param name="subType">Der Subtyp des View-Objekts. 
        /// Wenn 0 gibt der Objekttyp der Subtype an.</param>
        public ViewAECProperties(Type baseObjectType, int subType)
          : base(baseObjectType, subType)
        {
            // The constructor marks new objects with the current data version 2 and fills in all
            // roof and stair defaults before the handler is attached.
            this.DataVersion = 2;
            this.Initialize();
            // Applying these properties to a view rebuilds every stair and roof, as done in
            // OnAppliedToObject.
            this.AppliedToObject += new CyUpdateDialogEventHandler(OnAppliedToObject);
        }

        /// <summary>
        /// Creates the view dialog properties by copying the specified
        /// ViewDialogProperties object.
        /// </summary>
        /// <param name="source">The source object to copy the properties from.</param>
        /// <summary xml:lang="de">
        /// Erzeugt die Ansichtsdialog-Eigenschaften indem sie das angegebene Objekt 
        /// kopiert wird.
        ///</summary>
        ///<param name="source">Das Quellobjekt um die Eigenschaften von zu kopieren.</param>
        public ViewAECProperties(ViewAECProperties source)
          : base(source)
        {
            // New line and fill instances are created so that the copy never shares these objects
            // with the source. Changing a line width in the copy must not alter the source.
            this.roofSurfaceLineProps = new LineProperties(source.roofSurfaceLineProps);
            this.roofSurfaceFillProps = new FillProperties(source.roofSurfaceFillProps);
            this.withLinesInRoofPitch = source.withLinesInRoofPitch;
            this.lineInRoofPitchProps = new LineProperties(source.lineInRoofPitchProps);
            this.lineInRoofPitchDistance = source.lineInRoofPitchDistance;

            this.roofsCutDraw = source.roofsCutDraw;
            this.roofsCutHeight = source.roofsCutHeight;
            this.roofEdgesAboutCutDraw = source.roofEdgesAboutCutDraw;
            this.roofEdgesAboutCutLineProps = new LineProperties(source.roofEdgesAboutCutLineProps);
            this.wallsUnderRoofDraw = source.wallsUnderRoofDraw;
            this.wallsUnderRoofLineProps = new LineProperties(source.wallsUnderRoofLineProps);
            this.wallsUnderRoofFillProps = new FillProperties(source.wallsUnderRoofFillProps);
            this.roofIsobaricDraw = source.roofIsobaricDraw;
            this.roofIsobaricHeight1 = source.roofIsobaricHeight1;
            this.roofIsobaricHeight2 = source.roofIsobaricHeight2;
            this.roofIsobaricLineProps1 = new LineProperties(source.roofIsobaricLineProps1);
            this.roofIsobaricLineProps2 = new LineProperties(source.roofIsobaricLineProps2);

            this.stairVisibleEdgesLineProps = new LineProperties(source.stairVisibleEdgesLineProps);
            this.stairInvisibleEdgesLineProps = new LineProperties(source.stairInvisibleEdgesLineProps);
            this.stairCutDistance = source.stairCutDistance;
            this.stairCutHeight = source.stairCutHeight;
            this.stairCutAngle = source.stairCutAngle;
            this.stairWalkinglineVisibleLineProps = new LineProperties(source.stairWalkinglineVisibleLineProps);
            this.stairArrowWidth = source.stairArrowWidth;
            this.stairArrowLength = source.stairArrowLength;
            this.stairArrowFillProps = new FillProperties(source.stairArrowFillProps);

            // This copies all values once more through the public properties and the
            // CopyValuesFrom calls, on top of the field copies above.
            source.CopyValuesTo(this);
        }

        /// <summary cref="BaseProperties( SerializationInfo, StreamingContext )">
        /// </summary>
        protected ViewAECProperties(SerializationInfo info, StreamingContext context)
          : base(info, context)
        {
            try
            {
                // DataVersion has already been read from the stream by the base constructor at
                // this point. Version 0 streams hold none of these keys, version 1 streams hold
                // only the roof keys, and version 2 streams also hold the stair keys. The key
                // strings must match the names written in GetObjectData exactly, or GetValue
                // throws and the catch below resets every value.
                if (0 < this.DataVersion)
                {
                  this.roofSurfaceLineProps= (LineProperties)info.GetValue("RoofSurfaceLineProps",typeof(LineProperties));
                  this.roofSurfaceFillProps= (FillProperties)info.GetValue("RoofSurfaceFillProps",typeof(FillProperties));
                  this.withLinesInRoofPitch= info.GetBoolean("WithLinesInRoofPitch");
                  this.lineInRoofPitchProps= (LineProperties)info.GetValue("RoofPitchLineProps",typeof(LineProperties));
                  this.lineInRoofPitchDistance= info.GetDouble("RoofPitchLineDistance");
                  this.roofsCutDraw= info.GetBoolean("RoofsCutDraw");
                  this.roofsCutHeight= info.GetDouble("RoofsCutHeight");
                  this.roofEdgesAboutCutDraw= info.GetBoolean("RoofEdgesAboutCutDraw");
                  this.roofEdgesAboutCutLineProps= (LineProperties)info.GetValue("RoofEdgesAboutCutLineProps",typeof(LineProperties));
                  this.wallsUnderRoofDraw= info.GetBoolean("WallsUnderRoofDraw");
                  this.wallsUnderRoofLineProps= (LineProperties)info.GetValue("WallsUnderRoofLineProps",typeof(LineProperties));
                  this.wallsUnderRoofFillProps= (FillProperties)info.GetValue("WallsUnderRoofFillProps",typeof(FillProperties));
                  this.roofIsobaricDraw= info.GetBoolean("RoofIsobaricDraw");
                  this.roofIsobaricHeight1= info.GetDouble("RoofIsobaricHeight1");
                  this.roofIsobaricHeight2= info.GetDouble("RoofIsobaricHeight2");
                  this.roofIsobaricLineProps1= (LineProperties)info.GetValue("RoofIsobaricLineProps1",typeof(LineProperties));
                  this.roofIsobaricLineProps2= (LineProperties)info.GetValue("RoofIsobaricLineProps2",typeof(LineProperties));

                  // Streams of version 1 hold no stair keys, so the stair values are set to their
                  // built-in defaults instead of being read.
                  if (1 < this.DataVersion)
                  {
                    this.stairVisibleEdgesLineProps= (LineProperties)info.GetValue("StairVisibleEdgesLineProps",typeof(LineProperties));
                    this.stairInvisibleEdgesLineProps= (LineProperties)info.GetValue("StairInvisibleEdgesLineProps",typeof(LineProperties));
                    this.stairCutDistance= info.GetDouble("StairCutDistance");
                    this.stairCutHeight= info.GetDouble("StairCutHeight");
                    this.stairCutAngle= info.GetDouble("StairCutAngle");
                    this.stairWalkinglineVisibleLineProps= (LineProperties)info.GetValue("StairWalkinglineVisibleLineProps",typeof(LineProperties));
                    this.stairArrowWidth= info.GetDouble("StairArrowWidth");
                    this.stairArrowLength= info.GetDouble("StairArrowLength");
                    this.stairArrowFillProps= (FillProperties)info.GetValue("StairArrowFillProps",typeof(FillProperties));
                  }
                  else
                  {
                    InitializeNewStairVariables();
                  }
                }
                else
                {
                  // Version 0 streams hold no roof keys either, so the roof defaults are
                  // applied here. The stair fields get their stair defaults as well.
                  InitializeNewVariables();
                  InitializeNewStairVariables();
                }
            }
            catch (Exception ex)
            {
                // Any failure while reading, including a missing key or a wrong type, resets all
                // values through Initialize. This also discards values that were read successfully
                // before the failure, so the object is never left half loaded.
                Logging.Log(this, "ViewAECProperties( SerializationInfo info, StreamingContext context )", 
                    ex, LoggingType.Error);
                // Rescue values and keep on working
                this.Initialize();
            }
            // The handler is attached here as well as in the other constructor, because
            // deserialization does not run the regular constructor. Without this line, objects
            // loaded from a file would not rebuild stairs and roofs when they are applied.
            this.AppliedToObject += new CyUpdateDialogEventHandler(OnAppliedToObject);
        }

        /// <summary cref="BaseProperties.Dispose( Boolean )">
        /// </summary>
        protected override void Dispose(Boolean disposing)
        {
            try
            {
                // Unhooking happens only once and only on an explicit dispose. The base dispose
                // runs in every case because of the finally block.
                if (!this.disposed)
                {
                  if (disposing)
                  {
                    // The handler is removed so that the event no longer references this object
                    // after disposal.
                    this.AppliedToObject -= OnAppliedToObject;
                  }
                }
                this.disposed = true;
            }
            finally
            {  base.Dispose(disposing);  }
        }

        #endregion


        #region RoofSurfaceProperties

        /// <summary>
        /// The current properties object of the Roof surface lines.
        /// </summary>
        /// <summary xml:lang="de">
        /// Die aktuellen Eigenschaften der Dachflächenlinien.
        /// </summary>
        public LineProperties RoofSurfaceLineProps
        {
            get { return this.roofSurfaceLineProps; }
        }
        private LineProperties roofSurfaceLineProps = new LineProperties();

        /// <summary>
        /// The current properties object of the Roof surface fill.
        /// </summary>
        /// <summary xml:lang="de">
        /// Die aktuellen Eigenschaften des Dachflächenfüllung.
        /// </summary>
        public FillProperties RoofSurfaceFillProps
        {
            get { return this.roofSurfaceFillProps; }
        }
        private FillProperties roofSurfaceFillProps = new FillProperties();

        #endregion


        #region RoofPitchLinesProperties

        /// <summary>
        /// Gibt an ob Linien in der Dachfalllinie angezeigt sind.
        /// </summary>
        /// <summary xml:lang="de">
        /// Gets/Sets whether lines in the roof pitch are shown.
        /// </summary>
        public bool WithLinesInRoofPitch
        {
          get { return withLinesInRoofPitch;  }
          set { withLinesInRoofPitch= value;  }
        }
        /// <summary>
        /// The roof pitch lines are only drawn when this flag is set, using RoofPitchLineProps and
        /// RoofPitchLineDistance.
        /// </summary>
        private bool withLinesInRoofPitch= false;
        
        /// <summary>
        /// The current properties object of the Roof pitch lines.
        /// </summary>
        /// <summary xml:lang="de">
        /// Die aktuellen Eigenschaften der Dachfallinien.
        /// </summary>
        public LineProperties RoofPitchLineProps
        {
            get { return this.lineInRoofPitchProps; }
        }
        private LineProperties lineInRoofPitchProps = new LineProperties();
        
        /// <summary>
        /// Gets/Sets the distance of the lines from each other -in meters.
        /// </summary>
        /// <summary xml:lang="de">
        /// Gibt den Abstand der Dachfalllinien zueinander in Metern an.
        /// </summary>
        public double RoofPitchLineDistance
        {
            get { return this.lineInRoofPitchDistance; }
            set { this.lineInRoofPitchDistance = value;    }
        }
        /// <summary>
        /// The field initializers repeat the defaults set in InitializeNewVariables. They still
        /// matter for fields that no initializer method reassigns on a given load path.
        /// </summary>
        private double lineInRoofPitchDistance= 0.20;

        #endregion


        #region RoofsCutProperties

        /// <summary>
        /// Gets/Sets whether roofs shall be cut.
        /// </summary>
        /// <summary xml:lang="de">
        /// Gibt an, ob Dachflächeb geschnitten dargestellt werden.
        /// </summary>
        public bool RoofsCutDraw
        {
            get { return this.roofsCutDraw;  }
            set { this.roofsCutDraw= value;  }
        }
        private bool roofsCutDraw= false;
        
        /// <summary>
        /// Gets/Sets the cutting height of roofs.
        /// </summary>
        /// <summary xml:lang="de">
        /// Gibt die Schnitthöhe der Dachfläche an.
        /// </summary>
        public double RoofsCutHeight
        {
            get { return this.roofsCutHeight;  }
            set { this.roofsCutHeight= value;  }
        }
        private double roofsCutHeight= 1.5;
        
        /// <summary>
        /// Gibt an, ob die Kanten über der Schnitflche angezeigt werden sollen.
        /// </summary>
        public bool RoofEdgesAboutCutDraw
        {
            get { return this.roofEdgesAboutCutDraw;  }
            set { this.roofEdgesAboutCutDraw= value;  }
        }
        private bool roofEdgesAboutCutDraw= false;
        
        /// <summary>
        /// The current properties object of the Roof edges above the cut line.
        /// </summary>
        /// <summary xml:lang="de">
        /// Die aktuellen Eigenschaften der Dachflächenkanten oberhalb der Schnitflcheniinie.
        /// </summary>
        public LineProperties RoofEdgesAboutCutLineProps
        {
            get { return this.roofEdgesAboutCutLineProps; }
        }
        private LineProperties roofEdgesAboutCutLineProps = new LineProperties();
        
        /// <summary>
        /// Gibt an, ob die Wände unter dem Dach angezeigt werden sollen.
        /// </summary>
        public bool WallsUnderRoofDraw
        {
            get { return this.wallsUnderRoofDraw;  }
            set { this.wallsUnderRoofDraw= value;  }
        }
        private bool wallsUnderRoofDraw= false;
        
        /// <summary>
        /// The current properties object of the Walls under the roof.
        /// </summary>
        /// <summary xml:lang="de">
        /// Die aktuellen Eigenschaften der Schnitt-Wandlinie unter dem Dach.
        /// </summary>
        public LineProperties WallsUnderRoofLineProps
        {
            get { return this.wallsUnderRoofLineProps; }
        }
        private LineProperties wallsUnderRoofLineProps = new LineProperties();
        
        /// <summary>
        /// The current properties object of the Walls under the roof Fill.
        /// </summary>
        /// <summary xml:lang="de">
        /// Die aktuellen Eigenschaften der Wandfüllung unter dem Dach.
        /// </summary>
        public FillProperties WallsUnderRoofFillProps
        {
            get { return this.wallsUnderRoofFillProps; }
        }
        private FillProperties wallsUnderRoofFillProps = new FillProperties();

        #endregion


        #region RoofIsobaricProperties

        /// <summary>
        /// Gets/Sets whether the isobaric lines of roofs shall be drawn.
        /// </summary>
        /// <summary xml:lang="de">
        /// Gibt an, ob die Höhenlinien der Dachflächen dargestellt werden.
        /// </summary>
        public bool RoofIsobaricDraw
        {
            get { return this.roofIsobaricDraw;  }
            set { this.roofIsobaricDraw= value;  }
        }
        private bool roofIsobaricDraw= false;
        
        /// <summary>
        /// Gets/Sets the height of the first isobaric line of roofs.
        /// </summary>
        /// <summary xml:lang="de">
        /// Gibt die Höhe der ersten Höhenlinie der Dachfläche an.
        /// </summary>
        public double RoofIsobaricHeight1
        {
            get { return this.roofIsobaricHeight1;  }
            set { this.roofIsobaricHeight1= value;  }
        }
        private double roofIsobaricHeight1= 1.0;
        
        /// <summary>
        /// Gets/Sets the height of the second isobaric line of roofs.
        /// </summary>
        /// <summary xml:lang="de">
        /// Gibt die Höhe der zweiten Höhenlinie der Dachfläche an.
        /// </summary>
        public double RoofIsobaricHeight2
        {
            get { return this.roofIsobaricHeight2;  }
            set { this.roofIsobaricHeight2= value;  }
        }
        private double roofIsobaricHeight2= 2.0;
        
        /// <summary>
        /// Die aktuellen Eigenschaften der ersten Höhenlinie der Dachfläche.
        /// </summary>
        public LineProperties RoofIsobaricLineProps1
        {
            get { return this.roofIsobaricLineProps1;  }
        }
        private LineProperties roofIsobaricLineProps1 = new LineProperties();

        /// <summary>
        /// Die aktuellen Eigenschaften der zweiten Höhenlinie der Dachfläche.
        /// </summary>
        public LineProperties RoofIsobaricLineProps2
        {
            get { return this.roofIsobaricLineProps2;  }
        }
        private LineProperties roofIsobaricLineProps2 = new LineProperties();

        #endregion


        #region StairProperties

        /// <summary>
        /// The current properties object of the Stair visible edges lines.
        /// </summary>
        /// <summary xml:lang="de">
        /// Die aktuellen Eigenschaften der sichtbaren Stufenkanten.
        /// </summary>
        public LineProperties StairVisibleEdgesLineProps
        {
            get { return this.stairVisibleEdgesLineProps; }
        }
        private LineProperties stairVisibleEdgesLineProps = new LineProperties();
        
        /// <summary>
        /// The current properties object of the Stair invisible edges lines.
        /// </summary>
        /// <summary xml:lang="de">
        /// Die aktuellen Eigenschaften der unsichtbaren Stufenkanten.
        /// </summary>
        public LineProperties StairInvisibleEdgesLineProps
        {
            get { return this.stairInvisibleEdgesLineProps; }
        }
        private LineProperties stairInvisibleEdgesLineProps = new LineProperties();
        
        /// <summary>
        /// Gibt die Vorverlegung der Schnittlinie in m an.
        /// </summary>
        public double StairCutDistance
        {
            get { return this.stairCutDistance;  }
            set { this.stairCutDistance= value;  }
        }
        private double stairCutDistance= 0.10;
        
        /// <summary>
        /// Gibt die Schnitthöhe der Treppe an.
        /// </summary>
        public double StairCutHeight
        {
            get { return this.stairCutHeight;  }
            set { this.stairCutHeight= value;  }
        }
        private double stairCutHeight= 1.5;
        
        /// <summary>
        /// Gibt den Winkel bei der Schräganzeige der letzten Stufe in Radiant an.
        /// </summary>
        public double StairCutAngle
        {
            get { return this.stairCutAngle;  }
            set { this.stairCutAngle= value;  }
        }
        /// <summary>
        /// The field initializer converts 15 degrees to radians, which is the same value that
        /// InitializeNewStairVariables sets.
        /// </summary>
        private double stairCutAngle= Util.DegreesToRadians(15.0);
        
        /// <summary>
        /// The current properties object of the Stair walking line visible edges lines.
        /// </summary>
        /// <summary xml:lang="de">
        /// Die aktuellen Eigenschaften der Kanten der sichtbaren Stufenlaufleinien.
        /// </summary>
        public LineProperties StairWalkinglineVisibleLineProps
        {
            get { return this.stairWalkinglineVisibleLineProps; }
        }
        private LineProperties stairWalkinglineVisibleLineProps = new LineProperties();

        /// <summary>
        /// Gibt die die Breite des Pfeil am Anfang und Ende der Stufenlaufliene an.
        /// </summary>
        public double StairArrowWidth
        {
            get { return this.stairArrowWidth;  }
            set { this.stairArrowWidth= value;  }
        }
        private double stairArrowWidth= 0.50;
        
        /// <summary>
        /// Gibt die Länge des Pfeil am Anfang und Ende der Stufenlaufliene an.
        /// </summary>
        public double StairArrowLength
        {
            get { return this.stairArrowLength;  }
            set { this.stairArrowLength= value;  }
        }
        private double stairArrowLength= 0.50;
        
        /// <summary>
        /// The current properties object of the Stair arrow fill.
        /// </summary>
        /// <summary xml:lang="de">
        /// Die aktuellen Eigenschaften der Stufenpfeil-Füllungen.
        /// </summary>
        public FillProperties StairArrowFillProps
        {
            get { return this.stairArrowFillProps; }
        }
        private FillProperties stairArrowFillProps = new FillProperties();
        
        #endregion


        #region Methods

        /// <summary cref="Brivelin.CyGUI.Base.ICyDialogData.CopyValuesTo(CyDialogData)" />
        public override void CopyValuesTo(CyDialogData destination)
        {
          // A null destination is rejected before any value is touched.
          if( destination == null )
            throw new BaseArgumentNullException("destination");

          // Indicate self-referencing copies are harmless:
          if (destination == this)
              return;

          ViewAECProperties newViewDialogProps =
            destination as ViewAECProperties;

          // Complain when destination does not be a ViewDialogProperties:
          if (newViewDialogProps == null)
              throw new BaseArgumentException(
                  "destination must be of type ViewDialogProperties",
                  "destination");

          // This calls the private typed overload, not this method again, because the argument is
          // statically typed as ViewAECProperties.
          this.CopyValuesTo(newViewDialogProps);
        }

        /// <summary cref="Brivelin.CyGUI.Base.ICyDialogPageProvider.AddDialogPages(CyDialogPageArgs)" />
        public Boolean AddDialogPages(CyDialogPageArgs args)
        {
            // Without arguments there is no container to add the page to, and false reports that
            // no page was added.
            if (args == null)
                return false;

            ViewAECPropertiesPage page = new ViewAECPropertiesPage();
            // The page edits this object directly through the data reference, not a copy.
            page.SetDataReference(this);  // set the reference to this dialog data container
            page.ListImage = ResourceHelper.LoadBitmap("ViewProperty.bmp");
            page.TreeImage = ResourceHelper.LoadBitmap("ViewPropertyTree.bmp"); // image might be used when this page has subpages
            // The page is nested under a parent node when one is given. Otherwise it is placed at
            // the top level of the container.
            if (args.ParentPageNode != null)
                args.ParentPageNode.PageNodes.Add(page);
            else
                args.PageContainer.PageNodes.Add(page);

            return true;
        }

        /// <summary cref="Brivelin.CyGUI.Base.ICyDialogDefaultsProvider.ReadDefaults(CyDialogDefaultsEventArgs)" />
        public Boolean ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            #region Read values of view properties from configuration file
            // Without a configuration category nothing is read, and false is returned.
            CyConfigCategory category = eventArgs.ConfigCategory;
            if (category == null)
                return false;

            // PrefixIndex selects the key prefix that a nested line or fill object uses for its
            // own options. Line properties use indices 0 to 8 and fill properties use 0 to 2.
            // WriteDefaults must set the same index for each member, or values are read back into
            // the wrong element.
            eventArgs.PrefixIndex= 0;
            bool success = 
              this.roofSurfaceLineProps.ReadDefaults(eventArgs);
            success&= 
              this.roofSurfaceFillProps.ReadDefaults(eventArgs);
            
            // A missing option or a null value leaves the current value unchanged. A defaults file
            // that lacks newer keys therefore keeps the built-in defaults for them.
            CyConfigOption option = category.Options["WithLinesInRoofPitch"];
            if (option != null)
                if (option.Value != null)
                    this.withLinesInRoofPitch= (Boolean)option.Value;
            
            eventArgs.PrefixIndex= 1;
            success&= 
              this.lineInRoofPitchProps.ReadDefaults(eventArgs);
            
            option = category.Options["RoofPitchLineDistance"];
            if (option != null)
                if (option.Value != null)
                    this.lineInRoofPitchDistance= (Double)option.Value;
            
            option = category.Options["RoofsCutDraw"];
            if (option != null)
                if (option.Value != null)
                    this.roofsCutDraw= (Boolean)option.Value;
            
            option = category.Options["RoofsCutHeight"];
            if (option != null)
                if (option.Value != null)
                    this.roofsCutHeight= (Double)option.Value;
            
            option = category.Options["RoofEdgesAboutCutDraw"];
            if (option != null)
                if (option.Value != null)
                    this.roofEdgesAboutCutDraw= (Boolean)option.Value;
            
            eventArgs.PrefixIndex= 2;
            success =
              this.roofEdgesAboutCutLineProps.ReadDefaults(eventArgs);
            
            option = category.Options["WallsUnderRoofDraw"];
            if (option != null)
                if (option.Value != null)
                    this.wallsUnderRoofDraw= (Boolean)option.Value;
            
            eventArgs.PrefixIndex= 3;
            success&= 
              this.wallsUnderRoofLineProps.ReadDefaults(eventArgs);
            eventArgs.PrefixIndex= 1;
            success&= 
              this.wallsUnderRoofFillProps.ReadDefaults(eventArgs);
            
            option = category.Options["RoofIsobaricDraw"];
            if (option != null)
                if (option.Value != null)
                    this.roofIsobaricDraw= (Boolean)option.Value;
            
            option = category.Options["RoofIsobaricHeight1"];
            if (option != null)
                if (option.Value != null)
                    this.roofIsobaricHeight1= (Double)option.Value;
            
            option = category.Options["RoofIsobaricHeight2"];
            if (option != null)
                if (option.Value != null)
                    this.roofIsobaricHeight2= (Double)option.Value;
            
            eventArgs.PrefixIndex= 4;
            success = 
              this.roofIsobaricLineProps1.ReadDefaults(eventArgs);
            
            eventArgs.PrefixIndex= 5;
            success = 
              this.roofIsobaricLineProps2.ReadDefaults(eventArgs);
            
            eventArgs.PrefixIndex= 6;
            success = 
              this.stairVisibleEdgesLineProps.ReadDefaults(eventArgs);
            
            eventArgs.PrefixIndex= 7;
            this.stairInvisibleEdgesLineProps.ReadDefaults(eventArgs);
            
            option = category.Options["StairCutDistance"];
            if (option != null)
                if (option.Value != null)
                    this.stairCutDistance= (Double)option.Value;
            
            option = category.Options["StairCutHeight"];
            if (option != null)
                if (option.Value != null)
                    this.stairCutHeight= (Double)option.Value;
            
            option = category.Options["StairCutAngle"];
            if (option != null)
                if (option.Value != null)
                    this.stairCutAngle= (Double)option.Value;
            
            eventArgs.PrefixIndex= 8;
            success = 
              this.stairWalkinglineVisibleLineProps.ReadDefaults(eventArgs);
            
            option = category.Options["StairArrowWidth"];
            if (option != null)
                if (option.Value != null)
                    this.stairArrowWidth= (Double)option.Value;
            
            option = category.Options["StairArrowLength"];
            if (option != null)
                if (option.Value != null)
                    this.stairArrowLength= (Double)option.Value;
            
            eventArgs.PrefixIndex= 2;
            success =
              this.stairArrowFillProps.ReadDefaults(eventArgs);
            #endregion

            // The prefix index is reset to -1 so that later users of the same event args do not
            // inherit the last prefix.
            eventArgs.PrefixIndex= -1;
            return true;
        }

        /// <summary cref="Brivelin.CyGUI.Base.ICyDialogDefaultsProvider.WriteDefaults(CyDialogDefaultsEventArgs)" />
        public Boolean WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            #region Write values of view properties to the configuration file
            // Without a configuration category nothing is written, and false is returned.
            CyConfigCategory category = eventArgs.ConfigCategory;
            if (category == null) return false;
            
            // The prefix index used for each member here must equal the one used in ReadDefaults.
            eventArgs.PrefixIndex= 0;
            this.roofSurfaceLineProps.WriteDefaults(eventArgs);
            this.roofSurfaceFillProps.WriteDefaults(eventArgs);
            
            // The second argument asks the options collection to create the option when it does
            // not exist yet, unlike the plain lookup in ReadDefaults.
            CyConfigOption option = 
                category.Options["WithLinesInRoofPitch", true];
            if (option != null)
                option.Value= this.withLinesInRoofPitch;
            
            eventArgs.PrefixIndex= 1;
            Boolean succsess=
              this.lineInRoofPitchProps.WriteDefaults(eventArgs);
            
            option = category.Options["RoofPitchLineDistance", true];
            if (option != null)
                option.Value= this.lineInRoofPitchDistance;
            
            option = category.Options["RoofsCutDraw", true];
            if (option != null)
                option.Value= this.roofsCutDraw;
            
            option = category.Options["RoofsCutHeight", true];
            if (option != null)
                option.Value= this.roofsCutHeight;
            
            option = category.Options["RoofEdgesAboutCutDraw", true];
            if (option != null)
                option.Value= this.roofEdgesAboutCutDraw;

            eventArgs.PrefixIndex= 2;
            this.roofEdgesAboutCutLineProps.WriteDefaults(eventArgs);
            
            option = category.Options["WallsUnderRoofDraw", true];
            if (option != null)
                option.Value= this.wallsUnderRoofDraw;
            
            eventArgs.PrefixIndex= 3;
            succsess&= 
              this.wallsUnderRoofLineProps.WriteDefaults(eventArgs);
            eventArgs.PrefixIndex= 1;
            succsess&= 
              this.wallsUnderRoofFillProps.WriteDefaults(eventArgs);
            
            option = category.Options["RoofIsobaricDraw", true];
            if (option != null)
                option.Value= this.roofIsobaricDraw;
            
            option = category.Options["RoofIsobaricHeight1", true];
            if (option != null)
                option.Value= this.roofIsobaricHeight1;
            
            option = category.Options["RoofIsobaricHeight2", true];
            if (option != null)
                option.Value= this.roofIsobaricHeight2;
            
            eventArgs.PrefixIndex= 4;
            succsess&= 
              this.roofIsobaricLineProps1.WriteDefaults(eventArgs);

            eventArgs.PrefixIndex= 5;
            succsess&= 
              this.roofIsobaricLineProps2.WriteDefaults(eventArgs);

            eventArgs.PrefixIndex= 6;
            succsess&= 
              this.stairVisibleEdgesLineProps.WriteDefaults(eventArgs);
            
            eventArgs.PrefixIndex= 7;
            succsess&= 
              this.stairInvisibleEdgesLineProps.WriteDefaults(eventArgs);
            
            option = category.Options["StairCutDistance", true];
            if (option != null)
                option.Value= this.stairCutDistance;
            
            option = category.Options["StairCutHeight", true];
            if (option != null)
                option.Value= this.stairCutHeight;
            
            option = category.Options["StairCutAngle", true];
            if (option != null)
                option.Value= this.stairCutAngle;
            
            eventArgs.PrefixIndex= 8;
            succsess&= 
              this.stairWalkinglineVisibleLineProps.WriteDefaults(eventArgs);
            
            option = category.Options["StairArrowWidth", true];
            if (option != null)
                option.Value= this.stairArrowWidth;
            
            option = category.Options["StairArrowLength", true];
            if (option != null)
                option.Value= this.stairArrowLength;
            
            eventArgs.PrefixIndex= 2;
            succsess&= 
              this.stairArrowFillProps.WriteDefaults(eventArgs);
            #endregion

            // The prefix index is reset after writing, just as it is after reading.
            eventArgs.PrefixIndex= -1;
            // The result reports only whether the configuration could be persisted, not the
            // results of the nested writes.
            return category.Configuration.PersistChanges();
        }

        #endregion


        #region Implementation of IClone

        /// <summary cref="Brivelin.CyGUI.Base.ICyDialogData.Clone()" />
        public override Object Clone()
        {
            // Clone goes through the copy constructor, so the clone owns its own line and fill
            // objects.
            return new ViewAECProperties(this);
        }

        #endregion


        #region Implementation of ISerializable

        /// <summary cref="BaseObject.GetObjectData( SerializationInfo, StreamingContext )" />
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // DataVersion is set before the base call so that the base writes version 2 into the
            // stream. The deserialization constructor relies on that number to know that both the
            // roof block and the stair block are present.
            this.DataVersion= 2;
            base.GetObjectData(info, context);

          // The key names written here are the contract for the deserialization constructor and
          // must never be renamed without also reading the old names.
          info.AddValue("RoofSurfaceLineProps", this.roofSurfaceLineProps); // dataVersion= 1
          info.AddValue("RoofSurfaceFillProps", this.roofSurfaceFillProps); // dataVersion= 1
          info.AddValue("WithLinesInRoofPitch", this.withLinesInRoofPitch); // dataVersion= 1
          info.AddValue("RoofPitchLineProps", this.lineInRoofPitchProps); // dataVersion= 1
          info.AddValue("RoofPitchLineDistance", this.lineInRoofPitchDistance); // dataVersion= 1
          info.AddValue("RoofsCutDraw", this.roofsCutDraw); // dataVersion= 1
          info.AddValue("RoofsCutHeight", this.roofsCutHeight); // dataVersion= 1
          info.AddValue("RoofEdgesAboutCutDraw", this.roofEdgesAboutCutDraw); // dataVersion= 1
          info.AddValue("RoofEdgesAboutCutLineProps", this.roofEdgesAboutCutLineProps); // dataVersion= 1
          info.AddValue("WallsUnderRoofDraw", this.wallsUnderRoofDraw); // dataVersion= 1
          info.AddValue("WallsUnderRoofLineProps", this.wallsUnderRoofLineProps); // dataVersion= 1
          info.AddValue("WallsUnderRoofFillProps", this.wallsUnderRoofFillProps); // dataVersion= 1
          info.AddValue("RoofIsobaricDraw", this.roofIsobaricDraw); // dataVersion= 1
          info.AddValue("RoofIsobaricHeight1", this.roofIsobaricHeight1); // dataVersion= 1
          info.AddValue("RoofIsobaricHeight2", this.roofIsobaricHeight2); // dataVersion= 1
          info.AddValue("RoofIsobaricLineProps1", this.roofIsobaricLineProps1); // dataVersion= 1
          info.AddValue("RoofIsobaricLineProps2", this.roofIsobaricLineProps2); // dataVersion= 1

          // The stair keys exist only in streams of version 2 or higher, which is why the reader
          // checks for a version greater than 1 before reading them.
          info.AddValue("StairVisibleEdgesLineProps", this.stairVisibleEdgesLineProps); // dataVersion= 2
          info.AddValue("StairInvisibleEdgesLineProps", this.stairInvisibleEdgesLineProps); // dataVersion= 2
          info.AddValue("StairCutDistance", this.stairCutDistance); // dataVersion= 2
          info.AddValue("StairCutHeight", this.stairCutHeight); // dataVersion= 2
          info.AddValue("StairCutAngle", this.stairCutAngle); // dataVersion= 2
          info.AddValue("StairWalkinglineVisibleLineProps", this.stairWalkinglineVisibleLineProps); // dataVersion= 2
          info.AddValue("StairArrowWidth", this.stairArrowWidth); // dataVersion= 2
          info.AddValue("StairArrowLength", this.stairArrowLength); // dataVersion= 2
          info.AddValue("StairArrowFillProps", this.stairArrowFillProps); // dataVersion= 2
        }

        #endregion


        /// <summary>
        /// Rebuilds the views of all stairs and roofs of the selectable foils
        /// after the properties were applied to a view.
        /// </summary>
        private static void OnAppliedToObject( Object Sender, CyUpdateDialogEventArgs e )
        {
          // The target is either a view itself or an object that can supply its view foil. Any
          // other target is ignored.
          BView view= e.Target as BView;
          if (view == null)
          {
            IViewFoilProvider viewFoilProvider= e.Target as IViewFoilProvider;
            if (viewFoilProvider == null)
              return;
            view= viewFoilProvider.GetViewFoil();
            if (view == null)
              return;
          }

          // Without a complete view, view map and view manager chain there is nothing to rebuild,
          // so the method returns without touching the document.
          if (view.View == null || view.View.ViewMap == null || view.View.ViewMap.ViewMan == null) return;

          // The return value tells whether this call actually disabled the view managers. Only in
          // that case are they enabled again in the finally block, so an outer caller that had
          // already disabled them keeps them disabled.
          bool disabled= view.Document.DisableAllViewMans(ViewManEnableToggleFlags.UpdateBaseObjectViews);
          try
          {
            foreach (BaseObject foilObject in view.Document.DocumentGroup.BaseObjectList)
            {
              BFoil foil= foilObject as BFoil;
              if (foil == null) continue;
              // Elements on foils that are not selectable are left with their current views.
              if (!foil.IsSelectable) continue;
              foreach (BaseObject bo in foil.BaseObjectList)
              {
                // Treppe
                BaseStair stair= bo as BaseStair;
                if (stair != null)
                {
                  // Removing and re-inserting the element makes the view manager build a fresh
                  // view. That view then picks up the newly applied line, fill, cut and arrow
                  // settings. Passing false to both calls is kept identical for the remove and the
                  // insert.
                  view.Document.ViewManRemove(stair, false);
                  view.Document.ViewManInsert(stair, false);
                }

                // Roof
                BaseRoof roof= bo as BaseRoof;
                if (roof != null)
                {
                  view.Document.ViewManRemove(roof, false);
                  view.Document.ViewManInsert(roof, false);
                }
              }
            }
          }
          finally
          {
            if (disabled)
              view.Document.EnableAllViewMans(true);
          }
        }

        /// <summary>
        /// Copies all values of this object to the specified destination.
        /// </summary>
        private void CopyValuesTo(ViewAECProperties destination)
        {
          ((CyDialogData)destination.RoofSurfaceLineProps).CopyValuesFrom(this.RoofSurfaceLineProps);
          ((CyDialogData)destination.RoofSurfaceFillProps).CopyValuesFrom(this.RoofSurfaceFillProps);
          
          destination.WithLinesInRoofPitch= this.WithLinesInRoofPitch;
          ((CyDialogData)destination.RoofPitchLineProps).CopyValuesFrom(this.RoofPitchLineProps);
          destination.RoofPitchLineDistance= this.RoofPitchLineDistance;

          destination.RoofsCutDraw= this.RoofsCutDraw;
          destination.RoofsCutHeight= this.RoofsCutHeight;
          destination.RoofEdgesAboutCutDraw= this.RoofEdgesAboutCutDraw;
          ((CyDialogData)destination.RoofEdgesAboutCutLineProps).CopyValuesFrom(this.RoofEdgesAboutCutLineProps);
          destination.WallsUnderRoofDraw= this.WallsUnderRoofDraw;
          ((CyDialogData)destination.WallsUnderRoofLineProps).CopyValuesFrom(this.WallsUnderRoofLineProps);
          ((CyDialogData)destination.WallsUnderRoofFillProps).CopyValuesFrom(this.WallsUnderRoofFillProps);
          destination.RoofIsobaricDraw= this.RoofIsobaricDraw;
          destination.RoofIsobaricHeight1= this.RoofIsobaricHeight1;
          destination.RoofIsobaricHeight2= this.RoofIsobaricHeight2;
          ((CyDialogData)destination.RoofIsobaricLineProps1).CopyValuesFrom(this.RoofIsobaricLineProps1);
          ((CyDialogData)destination.RoofIsobaricLineProps2).CopyValuesFrom(this.RoofIsobaricLineProps2);

          ((CyDialogData)destination.StairVisibleEdgesLineProps).CopyValuesFrom(this.StairVisibleEdgesLineProps);
          ((CyDialogData)destination.StairInvisibleEdgesLineProps).CopyValuesFrom(this.StairInvisibleEdgesLineProps);
          destination.StairCutDistance= this.StairCutDistance;
          destination.StairCutHeight= this.StairCutHeight;
          destination.StairCutAngle= this.StairCutAngle;
          ((CyDialogData)destination.StairWalkinglineVisibleLineProps).CopyValuesFrom(this.StairWalkinglineVisibleLineProps);
          destination.StairArrowWidth= this.StairArrowWidth;
          destination.StairArrowLength= this.StairArrowLength;
          ((CyDialogData)destination.StairArrowFillProps).CopyValuesFrom(this.StairArrowFillProps);
        }

        /// <summary>
        /// Two step initialization (new methods are implemented in InitializeNewVariables and InitializeNewStairVariables)
        /// </summary>
        private void Initialize()
        {
            // The roof defaults belong to data version 1 and the stair defaults to version 2. They
            // are kept in two methods so that deserialization can apply only the block missing
            // from an older stream.
            InitializeNewVariables();
            InitializeNewStairVariables();
        }

        /// <summary>
        /// Initializes all variables after the last DataVersion=0
        /// </summary>
        private void InitializeNewVariables()
        {
            // IMPORTANT: Don't forget to also modify the method WriteDefaults:
            try
            {
                // Each nested object is replaced by a fresh instance before styling. Values from a
                // failed load therefore cannot survive in it.
                this.roofSurfaceLineProps= new LineProperties();
                // Line widths are given as float values, for example 0.18f, while distances and
                // heights below are doubles in meters.
                this.roofSurfaceLineProps.Width= 0.18f;
                this.roofSurfaceLineProps.LineColor= Color.Black;
                this.roofSurfaceLineProps.LineStyle= LineStyle.Solid;
                this.roofSurfaceLineProps.PenStyle= PenStyle.Solid;
                this.roofSurfaceFillProps= new FillProperties();
                this.roofSurfaceFillProps.FillStyle= FillStyle.Solid;
                this.roofSurfaceFillProps.BackColor= Color.WhiteSmoke;
                this.roofSurfaceFillProps.FillColor= Color.WhiteSmoke;
                this.withLinesInRoofPitch= false;
                this.lineInRoofPitchProps= new LineProperties();
                this.lineInRoofPitchProps.Width= 0.13f;
                this.lineInRoofPitchProps.LineColor= Color.Black;
                this.lineInRoofPitchProps.LineStyle= LineStyle.Solid;
                this.lineInRoofPitchProps.PenStyle= PenStyle.Solid;
                // This gives a spacing of 0.20 m between roof pitch lines, so a 2 m roof pitch
                // gets about 10 lines.
                this.lineInRoofPitchDistance= 0.20;
                this.roofsCutDraw= false;
                // A cut height of 1.5 m matches the field initializer. The two must be kept equal
                // so that fresh and reset objects agree.
                this.roofsCutHeight= 1.5;
                this.roofEdgesAboutCutDraw= false;
                this.roofEdgesAboutCutLineProps= new LineProperties();
                this.roofEdgesAboutCutLineProps.Width= 0.18f;
                this.roofEdgesAboutCutLineProps.LineColor= Color.Black;
                this.roofEdgesAboutCutLineProps.LineStyle= LineStyle.Solid;
                // The edges above the cut, the walls under the roof and the contour lines default
                // to the Hidden pen style, while the roof surface lines are Solid.
                this.roofEdgesAboutCutLineProps.PenStyle= PenStyle.Dash;
                this.wallsUnderRoofDraw= false;
                this.wallsUnderRoofLineProps= new LineProperties();
                this.wallsUnderRoofLineProps.Width= 0.18f;
                this.wallsUnderRoofLineProps.LineColor= Color.Black;
                this.wallsUnderRoofLineProps.LineStyle= LineStyle.Solid;
                this.wallsUnderRoofLineProps.PenStyle= PenStyle.Dash;
                this.wallsUnderRoofFillProps= new FillProperties();
                this.wallsUnderRoofFillProps.BackColor= Color.Gray;
                this.wallsUnderRoofFillProps.FillColor= Color.Gray;
                this.wallsUnderRoofFillProps.FillStyle= FillStyle.Solid;
                this.roofIsobaricDraw= false;
                // The two contour lines default to 1.0 m and 2.0 m. These values are not ordered
                // or checked against each other anywhere in this class.
                this.roofIsobaricHeight1= 1.0;
                this.roofIsobaricHeight2= 2.0;
                this.roofIsobaricLineProps1= new LineProperties();
                this.roofIsobaricLineProps1.Width= 0.25f;
                this.roofIsobaricLineProps1.LineColor= Color.Black;
                this.roofIsobaricLineProps1.LineStyle= LineStyle.Solid;
                this.roofIsobaricLineProps1.PenStyle= PenStyle.Dash;
                this.roofIsobaricLineProps2= new LineProperties();
                this.roofIsobaricLineProps2.Width= 0.25f;
                this.roofIsobaricLineProps2.LineColor= Color.Black;
                this.roofIsobaricLineProps2.LineStyle= LineStyle.Solid;
                this.roofIsobaricLineProps2.PenStyle= PenStyle.Dash;
            }
            catch (Exception ex)
            {
                // Errors are only logged. Any fields set before the failure keep their new values
                // and the rest keep their previous ones.
                Logging.Log(this, "InitializeNewVariables()", ex, LoggingType.Error);
                // Rescue values and keep on working
            }
        }

        /// <summary>
        /// Initializes all variables after the last DataVersion=1
        /// </summary>
        private void InitializeNewStairVariables()
        {
            // IMPORTANT: Don't forget to also modify the method WriteDefaults:
            try
            {
                this.stairVisibleEdgesLineProps= new LineProperties();
                this.stairVisibleEdgesLineProps.Width= 0.18f;
                this.stairVisibleEdgesLineProps.LineColor= Color.Black;
                this.stairVisibleEdgesLineProps.LineStyle= LineStyle.Solid;
                this.stairVisibleEdgesLineProps.PenStyle= PenStyle.Solid;
                this.stairInvisibleEdgesLineProps= new LineProperties();
                this.stairInvisibleEdgesLineProps.Width= 0.18f;
                this.stairInvisibleEdgesLineProps.LineColor= Color.Black;
                this.stairInvisibleEdgesLineProps.LineStyle= LineStyle.Solid;
                this.stairInvisibleEdgesLineProps.PenStyle= PenStyle.Dash;
                // The cut line of the stair is moved forward by 0.10 m by default.
                this.stairCutDistance= 0.10;
                this.stairCutHeight= 1.5;
                // The stored angle is in radians. 15 degrees is about 0.2618 rad, and the defaults
                // file stores the radian value as well.
                this.stairCutAngle= Util.DegreesToRadians(15.0);
                this.stairWalkinglineVisibleLineProps= new LineProperties();
                this.stairWalkinglineVisibleLineProps.Width= 0.18f;
                this.stairWalkinglineVisibleLineProps.LineColor= Color.Black;
                this.stairWalkinglineVisibleLineProps.LineStyle= LineStyle.Solid;
                this.stairWalkinglineVisibleLineProps.PenStyle= PenStyle.Solid;
                // The arrow at the walking line defaults to 0.50 m by 0.50 m.
                this.stairArrowWidth= 0.50;
                this.stairArrowLength= 0.50;
                this.stairArrowFillProps= new FillProperties();
                // The arrow fill is non-transparent white, so it hides what lies beneath the
                // arrow.
                this.stairArrowFillProps.FillStyle= FillStyle.Solid;
                this.stairArrowFillProps.FillColor= Color.White;
                this.stairArrowFillProps.BackColor= Color.White;
            }
            catch (Exception ex)
            {
                // Errors are only logged, so the stair values may be left partly reset.
                Logging.Log(this, "InitializeNewStairVariables()", ex, LoggingType.Error);
                // Rescue values and keep on working
            }
        }
    }
}
