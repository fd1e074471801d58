namespace Brivelin.CyCore.Text
{
    using System;
    using System.Collections;
    using System.Runtime.Serialization;
    using Brivelin.CyCore.Collections;
    using Brivelin.CyCore.Graphics2D;
    using Brivelin.CyCore.V2D;
    using Brivelin.CyGUI.Base;
    using Brivelin.CyGUI.Drawing;
    using Brivelin.CyMath;
    using Brivelin.CyMath.Collections;
    using Brivelin.CyMath.Geo2D;
    using Brivelin.CyMath.Geo3D;
    using Brivelin.PrilaZo;
    using Brivelin.PrilaZo.Attributes;
    using ResourceHelper = Brivelin.CyCore.ResourceHelper;


    /// <summary>
    /// General class for all text-based objects.
    /// </summary>
    [Serializable]
    public class BText : BaseObject, IGrapics2DElement, IToggleOffsetProvider
    {
        #region Constructor
        /// <summary>
        /// Private main constructor; the public one adds the properties and a position, the
        /// internal one leaves both to the caller, as BChildText does.
        /// </summary>
        private BText (
            Document doc, IView view, bool viewSpecific, Vector3 position,
            TextProperties properties, bool addProperties) : base (doc)
        {
            // Version 1 replaced the stored translation by the transformation matrix.
            ObjectVersion = 1;
            // A view specific text is drawn in every 2D view manager; others only in the top view.
            objectViewSpecific = viewSpecific;

            // Start size before the properties measure the text; a small non zero box keeps the
            // picking polygon valid.
            this.rectHeight = 0.1;
            // Same start value for width.
            this.rectWidth = 0.1;

            // Measured against the given view before the properties are added, so the size comes
            // from the caller's properties.
            properties.UpdateWorldDimensions (view, ref rectHeight, ref rectWidth);

            // The caller's properties are cloned so later edits here never change the object
            // passed in.
            if (addProperties == true)
            {
                // Clone of the caller's properties.
                TextProperties newProperties = (TextProperties)properties.Clone ();

                // Add the Property to our object
                // (the position of the inserted object properties changes during the insert because of the double link)
                int index = this.objectProps.Add (newProperties);
            }

            // A null position leaves the text at the origin of its transformation.
            if (position != null)
                transformation.MoveTo (position);
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="BText"/> class.
        /// </summary>
        /// <param name="doc">The document.</param>
        /// <param name="view">The view.</param>
        /// <param name="pos">The position.</param>
        /// <param name="properties">The text properties to initialize the view properties.</param>
        public BText (
            Document doc, IView view, bool viewSpecific, Vector3 pos,
            TextProperties properties) : this (doc, view, viewSpecific, pos, properties, true)
        { }


        /// <summary>
        /// Initializes a new instance of the <see cref="BText"/> class.
        /// </summary>
        /// <param name="doc">The document.</param>
        /// <param name="view">The view.</param>
        /// <param name="properties">The text properties to initialize the view properties.</param>
        internal BText (
            Document doc, IView view, bool viewSpecific, TextProperties properties) : this (doc, view, viewSpecific, null, properties, false)
        { }
        #endregion

        #region Copy Constructor

        /// <summary>
        /// Initializes a new instance of the <see cref="BText"/> class.
        /// </summary>
        /// <param name="source">The source.</param>
        public BText (BText source) : base (source)
        {
            // Size is copied; the rest comes from the base copy.
            this.rectHeight = source.RectHeight;
            // Same for width.
            this.rectWidth = source.RectWidth;
        }
        #endregion

        #region Serialization Constructor
        /// <summary>
        /// Needed for reanimating your object when deserialization occures
        /// </summary>
        /// <param name="info">The serialization information.</param>
        /// <param name="context">The streaming context.</param>
        protected BText (SerializationInfo info, StreamingContext context)
            : base (info, context)
        {
            // Streams older than version 1 stored the place as a plain vector, which is moved into
            // the transformation here.
            if (ObjectVersion < 1)
            {
                // Only older streams carry "#translation".
                Vector3 vector = (Vector3)info.GetValue ("#translation", typeof (Vector3));
                // Moves the matrix to the stored place.
                this.transformation.MoveTo (vector);
            }

            // get/restore information
            this.rectHeight = (double)info.GetValue ("#rectHeight", typeof (double));
            // Both sizes are read in every version.
            this.rectWidth = (double)info.GetValue ("#rectWidth", typeof (double));
        }
        #endregion

        #region Flags and Modifications
        /// <summary>
        /// Returns true if object isn't mutable by undefined next modification
        /// </summary>
        public override bool IsMutableBy (Modifications modification)
        {
            // exclude specific modi...
            if (FlagSet.AnyFlagsSet (modification,
                Modifications.RotateX |
                Modifications.RotateY |
                Modifications.RotateZ |
                Modifications.MirrorByAxis |
                Modifications.MirrorByPlane |
                Modifications.MirrowX |
                Modifications.MirrowY))
                return false;

            // Texts refuse every rotation and mirror kind listed above; all other modifications
            // are allowed.
            return true;
        }
        #endregion

        #region BaseObject Members
        /// <summary>
        /// Called when the object should delete itself from memory.  
        /// Derived classes normally override this method to free resources such as memory, 
        /// file pointers or sockets etc.  Overriden methods should not forget 
        /// to call the base implementation once before exiting.
        /// </summary>
        /// <param name="createUndoEntry">Default value: true</param>
        /// <remarks>
        /// Always implement freeing own resources after a call with createUndoEntry == false!!
        /// </remarks> 
        public override void Delete (bool createUndoEntry)
        {
            // Base delete runs first. The font is disposed only when no undo entry is made,
            // because an undo copy may still need it.
            base.Delete (createUndoEntry);

            // Handle diposal of font resource
            if (createUndoEntry == false)
            {
                // Without text properties there is no font to dispose.
                TextProperties props = this.TextProps;
                // No properties, no font.
                if (props != null)
                {
                    // A text without a font has nothing to dispose.
                    if (props.Font != null)
                        props.Font.Dispose ();
                }
            }
        }

        /// <summary>
        /// Updates the references after a undo/redo operation occured.  
        /// This member is intension to check if any referenced object has been removed/restored during
        /// an undo or redo action and might be overwritted to repair other internally used references.
        /// </summary>
        /// <param name="eventArgs">Event Arguments</param>
        public override void UpdateModified (BaseObjectEventArgs eventArgs)
        {
        }

        /// <summary>
        /// This method gets called right after initialization or data application occurs.  
        /// This is the right place to initialize your object according to the property's content and  
        /// all other relevant settings you may have defined.
        /// </summary>
        /// <param name="eventArgs">Event arguments containing additional data.</param>
        protected override void OnAppliedData (AppliedDataEventArgs eventArgs)
        {
            // Base first; then the font and size are rebuilt from the new data.
            base.OnAppliedData (eventArgs);

            // Without text properties there is nothing to rebuild.
            TextProperties props = this.TextProps;
            // No properties, no rebuild.
            if (props == null)
                return;

            // updates the rendering object
            props.CreateFontObject ();
            // The size is measured in the active view.
            props.UpdateWorldDimensions (Application.ActiveView, ref rectHeight, ref rectWidth);

            // after applying data handle correct text placement
            AnchorPointChangedData anchorPointChange = null;
            // The anchor data comes from ApplyDataToObject through eventArgs.EventArgs.Tag; any
            // missing step leaves it null and skips the shift.
            if (eventArgs != null)
                if (eventArgs.EventArgs != null)
                    if (eventArgs.EventArgs.Tag != null)
                        anchorPointChange = eventArgs.EventArgs.Tag as AnchorPointChangedData;

            // The text is shifted so it stays where it was drawn when only the alignment changed.
            if (anchorPointChange != null)
            {
                // anchor point changed
                if (props.TextData.HAlign != anchorPointChange.HAlign || props.TextData.VAlign != anchorPointChange.VAlign)
                {
                    // Measured in scaled drawing units, see GetDimensions.
                    double height;
                    // Width in the same units.
                    double width;
                    // Sizes are scaled by the view unless the text is scaled itself.
                    GetDimensions (out height, out width);

                    // Offsets start at zero so an unchanged axis is not moved.
                    double xOffset = 0;
                    // Vertical offset starts at zero.
                    double yOffset = 0;

                    // h- and valign changed
                    if (props.TextData.HAlign != anchorPointChange.HAlign)
                    {
                        // Example: width 4, old center, new left: the anchor point moves by -2 so
                        // the text stays put.
                        if (props.TextData.HAlign == HAlignment.Left)
                        {
                            // From center to left: half the width back.
                            if (anchorPointChange.HAlign == HAlignment.Center)      // from center to left
                                xOffset = -0.5 * width;
                            else if (anchorPointChange.HAlign == HAlignment.Right)  // from right to left
                                xOffset = -1 * width;
                        }
                        else if (props.TextData.HAlign == HAlignment.Center)
                        {
                            // From left to center: half the width forward.
                            if (anchorPointChange.HAlign == HAlignment.Left)        // from left to center
                                xOffset = 0.5 * width;
                            else if (anchorPointChange.HAlign == HAlignment.Right)  // from right to center
                                xOffset = -0.5 * width;
                        }
                        else if (props.TextData.HAlign == HAlignment.Right)
                        {
                            // From left to right: a full width forward.
                            if (anchorPointChange.HAlign == HAlignment.Left)        // from left to right
                                xOffset = 1 * width;
                            else if (anchorPointChange.HAlign == HAlignment.Center) // from center to right
                                xOffset = 0.5 * width;
                        }
                    }

                    // Vertical shift uses the height the same way; example: height 2, old bottom,
                    // new top gives +2.
                    if (props.TextData.VAlign != anchorPointChange.VAlign)
                    {
                        // New alignment top.
                        if (props.TextData.VAlign == VAlignment.Top)
                        {
                            // From middle to top: half the height up.
                            if (anchorPointChange.VAlign == VAlignment.Center)      // from middle to top
                                yOffset = 0.5 * height;
                            else if (anchorPointChange.VAlign == VAlignment.Bottom)  // from bottom to top
                                yOffset = 1 * height;
                        }
                        else if (props.TextData.VAlign == VAlignment.Center)
                        {
                            // From top to middle: half the height down.
                            if (anchorPointChange.VAlign == VAlignment.Top)        // from top to middle
                                yOffset = -0.5 * height;
                            else if (anchorPointChange.VAlign == VAlignment.Bottom)  // from bottom to middle
                                yOffset = 0.5 * height;
                        }
                        else if (props.TextData.VAlign == VAlignment.Bottom)
                        {
                            // From top to bottom: a full height down.
                            if (anchorPointChange.VAlign == VAlignment.Top)        // from top to bottom
                                yOffset = -1 * height;
                            else if (anchorPointChange.VAlign == VAlignment.Center)  // from middle to bottom
                                yOffset = -0.5 * height;
                        }
                    }

                    // move the transformation
                    transformation.Move (xOffset, yOffset);
                }
            }
        }

        /// <summary>
        /// Rotates the object around a given center and axis
        /// </summary>
        public override void Rotate (Vector3 center, Vector3 axis, double angle, bool createUndoEntry)
        {
            // Base rotation first; then the angle of the text follows.
            base.Rotate (center, axis, angle, createUndoEntry);

            // Without text properties only the transformation turns.
            TextProperties textProperties = this.TextProps;
            // No properties, no angle to change.
            if (textProperties != null)
            {
                // Output vectors for Matrix4.Decompose.
                Vector3 x = new Vector3 ();
                // Output vector.
                Vector3 n = new Vector3 ();
                // Output vector.
                Vector3 z = new Vector3 ();
                // Output vector.
                Vector3 v = new Vector3 ();
                // Get Translation out of matrix
                bool hr = Matrix4.Decompose (transformation.Matrix, x, n, z, v);
                // The angle of the text is changed by the negative rotation angle; example: a
                // rotation of 30 lowers the angle by 30.
                textProperties.Angle += -angle;
            }
        }

        /// <summary>
        /// Inserts the 2D representation of the object used by the respective ViewMan2D.
        /// </summary>
        public override void Insert2DRep (ViewMan2D viewMan)
        {
            // Only draw in Wire and Top view on XY Plane
            if (!this.IsViewSpecific && !(viewMan is ViewManTopView))
                return;

            // Without text properties nothing is drawn.
            TextProperties props = this.TextProps;
            // No properties, no text.
            if (props != null)
            {
                // Drawn at the origin of the transformation with the current box size.
                viewMan.InsertText (this, transformation.Matrix.Origin, props, rectHeight, rectWidth, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable);
            }
        }

        /// <summary>
        /// Inserts the 3D representation of the object used by the respective ViewMan3D.
        /// </summary>
        public override void Insert3DRep (ViewMan3D viewMan)
        {
        }
#endregion
        #region PickingTest Members
        /// <summary>
        /// Creates a 2D-wire representation of the object in x/y-world coordinates.
        /// </summary>
        /// <remarks>
        /// Applies tranformation
        /// </remarks>
        public override Poly2 GetPoly2D (ViewMan2D viewMan)
        {
            // Only the top view has a text box polygon; other views use the base shape.
            if (viewMan is ViewManTopView)
            {
                // Box starts at the anchor at the top left and grows right and down.
                Poly2 poly = new Poly2 ();
                // Top left corner.
                poly.Points.Add (new Vector2 (0, 0));
                // Bottom left corner.
                poly.Points.Add (new Vector2 (0, -rectHeight));
                // Bottom right corner.
                poly.Points.Add (new Vector2 (rectWidth, -rectHeight));
                // Top right corner.
                poly.Points.Add (new Vector2 (rectWidth, 0));
                // Closed so the box is a full outline.
                poly.Closed = true;

                // scale if necessary
                TextProperties textProps = this.TextProps;
                if (textProps != null)
                {
                    // Unscaled texts have sizes per view scale, so the box grows with it; example:
                    // height 0.1 at scale 50 gives 5.
                    if (!textProps.TextData.Scaled) poly.Scale (viewMan.Scale, viewMan.Scale);

                    // offset polygon for align center or right
                    // dimensions ALREADY SCALED!
                    BBox2 bBox = poly.GetBBox ();
                    // Shifts the box so the anchor sits at the chosen horizontal alignment.
                    if (textProps.TextData.HAlign == HAlignment.Center)
                        poly.Translate (-0.5 * bBox.Width, 0);
                    else if (textProps.TextData.HAlign == HAlignment.Right)
                        poly.Translate (-bBox.Width, 0);
                    // Shifts the box so the anchor sits at the chosen vertical alignment.
                    if (textProps.TextData.VAlign == VAlignment.Center)
                        poly.Translate ( 0, 0.5 * bBox.Height );
                    else if ( textProps.TextData.VAlign == VAlignment.Bottom )
                        poly.Translate ( 0, bBox.Height );

                    // rotate 2d poly around its basepoint at 0,0
                    poly.Rotate (textProps.Angle);
                }

                // translate
                Vector3 trans3D = this.transformation.Matrix.Origin;
                // Moved to the text position last, after scaling, alignment and rotation about the
                // anchor.
                poly.Translate (trans3D.x, trans3D.y);
                // Polygon in world x/y coordinates.
                return poly;
            }
            // Other views get the base shape.
            return base.GetPoly2D (viewMan);
        }
#endregion

        #region ICloneable Members
        /// <summary>
        /// Creates a new object that is a copy of the current instance
        /// </summary>
        public override object Clone ()
        {
            // New GUID, so the copy can live next to the original.
            BText clonedObject = new BText (this);

            // Change the GUID
            clonedObject.objectGuid = Guid.NewGuid ();

            // The copy has its own identity.
            return clonedObject;
        }

        /// <summary>
        /// Creates a new object that is a copy of the current instance for undo purposes
        /// </summary>
        public override object CloneUndo ()
        {
            // Undo copies keep the original GUID.
            return new BText (this);
        }
#endregion

        #region Typename Members
        /// <summary>
        /// Returns the string of the specified type name format.
        /// </summary>
        /// <param name="nameCase">Case format of the string.</param>
        /// <returns>Type name string in the specified case format.</returns>
        public override string GetTypeName (TypeNameCase nameCase)
        {
            // Known cases give text resource names; all others fall back to the base.
            switch (nameCase)
            {
            // Default name.
            case TypeNameCase.Genitive:
                // Resource text for the default name.
                return ResourceHelper.GetString ("strTextsTypeNameDefault");
            // Plural name.
            case TypeNameCase.Plural:
                // Resource text for the plural.
                return ResourceHelper.GetString ("strTextsTypeNamePlural");
            // Singular name.
            case TypeNameCase.Singular:
                // Resource text for the singular.
                return ResourceHelper.GetString ("strTextsTypeNameSingular");
            }

            // Other cases use the base name.
            return base.GetTypeName (nameCase);
        }
#endregion

        #region Modification Members (GUI dialogs)
        /// <summary>
        /// Applies the dialog data to the object, remembering the current anchor point for the text placement.
        /// </summary>
        /// <param name="dataObjects">Collection of the dialog data of all involved objects.</param>
        /// <param name="eventArgs">The event arguments containing the old and new state of the involved objects.</param>
        public override bool ApplyDataToObject (IList dataObjects, CyDialogChangeEventArgs eventArgs)
        {
            // A missing event object is created so the old alignment can be passed on to
            // OnAppliedData.
            if (eventArgs == null)
                eventArgs = new CyDialogChangeEventArgs ();
            // save current text dimensions
            eventArgs.Tag = GetAnchorPointData ();

            // The old alignment reaches OnAppliedData, which shifts the text if the alignment
            // changed.
            return base.ApplyDataToObject (dataObjects, eventArgs);
        }

        /// <summary>
        /// Same as above for a single data object.
        /// </summary>
        public override bool ApplyDataToObject (CyDialogData data, CyDialogChangeEventArgs eventArgs)
        {
            // A missing event object is created here too.
            if (eventArgs == null)
                eventArgs = new CyDialogChangeEventArgs ();
            // save current text dimensions
            eventArgs.Tag = GetAnchorPointData ();

            // Applies the data with the old alignment attached.
            return base.ApplyDataToObject (data, eventArgs);
        }
#endregion

        #region IBasicSerialization members
        /// <summary>
        /// Populates a <see cref="SerializationInfo"/> with the data needed to serialize the target object.
        /// </summary>
        /// <param name="info">The destination <see cref="SerializationInfo"/> to populate with data.</param>
        /// <param name="context">The destination context for this serialization.</param>
        public override void GetObjectData (SerializationInfo info, StreamingContext context)
        {
            // Set base object version
            this.ObjectVersion = 1;
            // Let base object first add its data
            base.GetObjectData (info, context);
            // Text specific
            info.AddValue ("#rectHeight", rectHeight);
            // Both sizes are written in every version.
            info.AddValue ("#rectWidth", rectWidth);
        }
#endregion

        #region IToggleOffsetProvider Members
        /// <summary>
        /// Gives no offsets here, as a text moves by its insertion point alone; derived texts may override.
        /// </summary>
        public virtual bool AddToggleOffsets (Vector3List toggleOffsets, Modifications modification)
        {
            return false;
        }

        /// <summary>
        /// Does nothing here; derived texts may override.
        /// </summary>
        public virtual void TransformToggleOffset (Vector3 toggleOffset)
        {
            // null operation by default
        }

        /// <summary>
        /// Does nothing here.
        /// </summary>
        public void RotateInViewPlane(Vector3 center, double angle)
        {
            // No action.
            return;
        }
#endregion

        #region Public Properties
        /// <summary>
        /// The text properties of this object.
        /// </summary>
        [AssignableProperty (typeof (ResourceHelper), "strTextProperties", AssignablePropertyType.Public)]
        public TextProperties TextProps
        {
            // Null when no TextProperties were added.
            get
            {
                // Looks up the first TextProperties in the property collection by type.
                return objectProps.GetTypedObject (typeof (TextProperties)) as TextProperties;
            }
        }

        /// <summary>
        /// The height of the text rectangle.
        /// </summary>
        public double RectHeight
        {
            // World height as last measured.
            get { return rectHeight; }
        }

        /// <summary>
        /// The width of the text rectangle.
        /// </summary>
        public double RectWidth
        {
            // World width as last measured.
            get { return rectWidth; }
        }
#endregion

        #region Private Class - AnchorPointChangedData
        /// <summary>
        /// Holds the alignment before a dialog apply, so the text can be shifted after it.
        /// </summary>
        private class AnchorPointChangedData
        {
            /// <summary>
            /// Old horizontal alignment.
            /// </summary>
            internal HAlignment HAlign;
            /// <summary>
            /// Old vertical alignment.
            /// </summary>
            internal VAlignment VAlign;
        }
#endregion

        #region Private Methods
        /// <summary>
        /// Rotates a 2D point by a and puts it into the XZ or XY plane.
        /// </summary>
        private static void AddPointToCollList (Vector3List list, double xVec, double yVec, bool xz, double a)
        {
            // The point before rotation.
            Vector2 v = new Vector2 (xVec, yVec);
            // Rotation by a.
            v.Rotate (a);
            // True places y into z.
            if (xz == true)
                list.Add (new Vector3 (v.x, 0, v.y));
            else
                list.Add (new Vector3 (v.x, v.y, 0));
        }

        /// <summary>
        /// Gets the anchor point setting and saves it inside a class encapsulating this information.
        /// </summary>
        private AnchorPointChangedData GetAnchorPointData ()
        {
            // save current text dimensions
            TextProperties props = TextProps;
            // Without properties no alignment is known, and OnAppliedData then makes no shift.
            if (props == null)
                return null;

            // Holds the old alignment.
            AnchorPointChangedData result = new AnchorPointChangedData ();

            // Old horizontal alignment.
            result.HAlign = props.TextData.HAlign;
            // Old vertical alignment.
            result.VAlign = props.TextData.VAlign;

            // Returned to be stored in the event tag.
            return result;
        }

        /// <summary>
        /// Gets the dimensions of the text unscaled as sizes insert 2D.
        /// </summary>
        private void GetDimensions (out double height, out double width)
        {
            // World sizes as stored.
            height = rectHeight;
            // Width the same way.
            width = rectWidth;

            // scale
            TextProperties textProps = this.TextProps;
            // Without text data the stored sizes are used as they are.
            if (textProps == null || textProps.TextData == null)
                return;

            // Unscaled texts are scaled by the active 2D view, like the picking polygon.
            if (!textProps.TextData.Scaled)
            {
                // 50 is used when no 2D view is active.
                double scale = 50;
                // get viewman
                ViewMan2D viewMan = Application.ActiveViewMan as ViewMan2D;
                // The active 2D view's scale replaces the fallback.
                if (viewMan != null)
                    scale = viewMan.Scale;

                // Example: height 0.1 at scale 50 gives 5.
                height *= scale;
                // Width is scaled the same way.
                width *= scale;
            }
        }
#endregion

        #region Protected Variables
        /// <summary>
        /// The height of the text rectangle.
        /// </summary>
        protected double rectHeight;

        /// <summary>
        /// The width of the text rectangle.
        /// </summary>
        protected double rectWidth;
#endregion
    }
}
