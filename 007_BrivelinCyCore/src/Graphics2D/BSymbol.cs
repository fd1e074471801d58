using System;
using System.Collections.Generic;
using System.Text;
using System.Runtime.Serialization;
using System.Windows.Forms;
using System.IO;
using System.Drawing.Drawing2D;

using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Serialization;
using Brivelin.CyCore.V2D;
using Brivelin.CyCore.Text;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Brivelin.PrilaZo.Attributes;

using Brivelin.MeltaBex;

using Brivelin.DalraVel;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;

using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;


namespace Brivelin.CyCore.Graphics2D
{
    /// <summary>
    /// Creates a <code>Symbol</code> with the specified file and the specified V2DObjects. The symbol has a size, that corresponds to given width and height.
    /// </summary>
    [Serializable]
    public class BSymbol : BaseObject, IGrapics2DElement, IToggleOffsetProvider, ICustomTaskProvider, IItemTextProvider
    {
		#region Member variables...

		protected readonly string fileName;
		protected V2DObjectList v2dObjects;
        private string itemText; 

		#endregion

		#region Construction related functions

		/// <summary>
        /// Creates a symbol, with specified file and list of V2DObjects (serializable objects that will build a graphic representation). Note that the size is automatically determined.
        /// </summary>
		/// <param name="doc">Document that should own the object. Must not be null.</param>
		/// <param name="v2dObjectList">V2DObjectList to be copied to internal V2DObjectList. If null, nothing will be copied to the internal list.</param>
        /// <param name="symbolFile">Symbol file.</param>
		/// <exception cref="Brivelin.CyUtil.BaseInvalidOperationException">If the specified file cannot be loaded, an exception is thrown.</exception>
		public BSymbol(Document doc, V2DObjectCollList v2dObjectList, string symbolFile)
			: base(doc)
		{
			// Exit if we do not have a valid symbol file name.
			if((symbolFile == null) || (symbolFile == string.Empty))
			{
				throw new BaseInvalidOperationException(ResourceHelper.GetString("strIllegalNullArgument"));
			}

			// Copy vector objects
			if( v2dObjectList == null )
			{
				// With no list given, the symbol file itself is the source; the loader is picked
				// by the file's extension from the 2D symbol registry.
				IGraphics2DLoader loader = (IOManager.IORegistry[CyFileType.Graphics2D].FindLoaderByExtension(symbolFile) as IGraphics2DLoader);
				if( loader == null )
				{
					throw new BaseArgumentOutOfRangeException(ResourceHelper.GetString("strInvalidFileLoader"), symbolFile);
				}
				v2dObjects = loader.Load(symbolFile);
				// A loader that returns null yields an empty symbol rather than a failure, so the
				// bounding box below is taken over no objects.
				if( v2dObjects == null )
				{
					v2dObjects = new V2DObjectList();
				}
			}
			else
			{
				// Copy() is added rather than the caller's objects, so the symbol never shares
				// V2DObjects with the list it was built from.
				v2dObjects = new V2DObjectList(v2dObjectList.Count);
				v2dObjects.AddRange(v2dObjectList.Copy());
			}
			// Every contained object is made to report this symbol as owner, whichever branch
			// filled the list.
			v2dObjects.PromoteOwner(this);

			// The name is stored relative to the symbol default paths when possible, so a document
			// keeps working when the symbol library moves; a null or empty result falls back to
			// the name as given.
			this.fileName = IOManager.IORegistry[CyFileType.Graphics2D].DefaultPaths.GetRelativePath(symbolFile);
			// Copy filename.
			if(this.fileName == null || this.fileName == string.Empty)
			{
				this.fileName = symbolFile;
			}

			// Determine the dimension by bounding boxes.
			V2DBoundingBox bbox = v2dObjects.GetBoundingBox();
			// The initial width and height equal the bounding box of the loaded objects, which
			// makes the first scale factors in OnAppliedData exactly 1.0.
			SymbolProperties props = new SymbolProperties(typeof(BSymbol), 0, bbox.Width, bbox.Height);

			// Do not use accessors here, as the cached props are not yet initialized.
			int result = base.objectProps.Add(props);

			this.itemText = String.Empty;
		}

		#endregion
		
		#region Copy-Construction

		/// <summary>
        /// Copy constructor.
        /// </summary>
        public BSymbol(BSymbol source) : base(source)
		{
			// Copy data defined in this type
			this.v2dObjects = new V2DObjectList(source.v2dObjects.Count);
			// Same deep copy as in the main constructor; the copy does not call PromoteOwner, so
			// the copied objects keep whatever owner Copy() gives them.
			this.v2dObjects.AddRange(source.v2dObjects.Copy());
			this.fileName = source.fileName;
            this.itemText = source.itemText;
		}

		#endregion

		
		#region Deserialization...

        /// <summary>
        /// Object initialization after serialization.
        /// Information from the info object is used to initialize and load fields with the file name, the toggle objects and origin.
        /// </summary>
        protected BSymbol(SerializationInfo info, StreamingContext context) : base(info, context)
		{
			// Deserialize data defined in this type.
			this.v2dObjects = null;
			// Only the file name is stored; the objects are reloaded from that file in
			// OnDeserialization, which is why v2dObjects stays null here.
			this.fileName = info.GetString("fileName");
            BaseObject.ConvertToCaadOne(ref this.fileName);

            // ItemText is only read for file versions that pass this check; older files start with
            // an empty text.
            if (DocumentLoader.CheckFileVersion(context, 0, 4))
            {
                this.itemText = info.GetString("ItemText");
            }
            else
            {
                this.itemText = string.Empty;
            }
		}

		#endregion

		#region Mutability

		
		/// <summary>
		/// Any rotation about X, Y or Z through this path is refused, since the symbol is 2D and
		/// rotates only via its Angle property.
		/// </summary>
		public override bool IsMutableBy( Modifications modification )
		{
			if( FlagSet.AnyFlagsSet(modification, (Modifications.RotateX | Modifications.RotateY | Modifications.RotateZ)) )
			{
				return false;
			}

			return true;
		}

		#endregion

		#region Updating.

		/// <summary>
		/// This is neither used nor neccessary, since any scaling/rotation is 
		/// reflected in the transformation matrix and any scaling in the Props. - 
		/// In case of a calculated value, this could be, however the value changed event is empty by now.
		/// </summary>
		/// <param name="eventArgs"></param>
		public override void UpdateModified(BaseObjectEventArgs eventArgs)
		{
			
		}

		#endregion
		
		#region Transformation overrides

		///<inheritdoc/>
		public override void Rotate(Vector3 center, Vector3 axis, double angle, bool createUndoEntry)
		{
			// Do not accept values that are not for z-Axis. We are only valid for 2d.
            base.Rotate(center, new Vector3(0.0, 0.0, 1.0), angle, createUndoEntry);
		}
		#endregion

		#region Graphics

		/// <summary>
        /// Obtains the graphical 2D-representation of the symbol by getting all contained V2DObjects 
		/// and decomposing the symbol matrix in rotation, scaling and translation. Then it 
		/// obtains the 2D-representation of the symbol by forwarding the symbol transformation matrix
		/// to every v2dObject. The symbol matrix has to be applied to the translation of the index<i>.
        /// </summary>
		/// <param name="viewMan">ViewMan2D to insert into (if the foil is insertable into the view).</param>
		public override void Insert2DRep(ViewMan2D viewMan)
		{
		    // Symbols that are not view specific are skipped in views that prefer view-specific
		    // reps.
		    if (!IsViewSpecific && viewMan.PrefersViewSpecific)
		    {
		        return;
		    }

			// Check if we have filled objects...
			if(v2dObjects !=null)
			{
                // If the viewMan prefers viewspecific reps, and we have no viewspecific rep, do not render.

				V2DObjectList toInsert = new V2DObjectList(v2dObjects);

				//... decompose our transformation matrix in rotation, scaling and translation ...
				Vector3 scaling = new Vector3();
				Vector3 translate = new Vector3();
				Vector3 rotation = new Vector3();
				Vector3 shearing = new Vector3();
                // The decompose result is not checked; on a matrix that does not decompose, the
                // vectors keep whatever values Decompose leaves.
                bool decomposable = Matrix4.Decompose(this.transformation.Matrix, scaling, translate, rotation, shearing);

				//... get the center in world coordinates...
				Vector3 symbolHandle = new Vector3();
				// The handle starts at the origin and is moved by the translation, so it is the
				// world position of the symbol's origin.
				symbolHandle.Translate(translate);
				
				//... find the center in view coordinates...
				//... create a polygon with corners to node centers...
				//... and add our symbol to it at the center...
				Vector3 vec = viewMan.WCtoViewManC(symbolHandle);

                // The list is rebuilt in view coordinates: scale first, then rotate about Z, then
                // move to the handle mapped into the view. Shearing and X/Y rotation are dropped.
                Matrix4 scale = Matrix4.Scaling(scaling.x, scaling.y, scaling.z);
                Matrix4 rot = new Matrix4();
                rot.InitZRotated(rotation.z);
                scale.PostConcat(rot);
                scale.PostTranslate(vec);

				//... transform them to the symbol location...
				toInsert.Transform(scale);

				//... and insert the polygon into the viewrepresentation
				viewMan.InsertV2DObjectList(this, toInsert);
			}
		}

		///<inheritdoc/>
		public override void Insert3DRep(ViewMan3D viewMan)
		{
			// nothing irrelv. in 3D..
		}

		#endregion

		#region Cloning

        /// <inheritdoc/>
        public override object Clone()
		{
			// A clone is a new object and gets its own Guid; CloneUndo below keeps the Guid so an
			// undo snapshot stays tied to the same object.
			BSymbol symbol = new BSymbol(this);
			symbol.objectGuid = Guid.NewGuid();
			return symbol;
		}

        /// <inheritdoc/>
        public override object CloneUndo()
		{
			return new BSymbol(this);
		}

		#endregion
		
		#region BaseType/IValueRange Overrides

		/// <summary>
		/// Overwriten from BaseObject.
		/// NOTE: This should be a unique name.
		/// </summary>
		public override string GetTypeName(TypeNameCase nameCase)
		{
			switch(nameCase)
			{
				default:
					return base.GetTypeName(nameCase);

				case TypeNameCase.Singular:
                    return ResourceHelper.GetString("bookTreeCat060");

				case TypeNameCase.Plural:
                    return ResourceHelper.GetString("strSymbol");
				case TypeNameCase.Genitive:
                    return ResourceHelper.GetString("strSymbol2d");
			}
		}

		#endregion
		
		#region Applied Data Handling.

		/// <summary>
		/// Called when ApplyData was called and data were changed.
		/// </summary>
		/// <param name="eventArgs">For the specific event.</param>
		protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
		{
			base.OnAppliedData(eventArgs);

			// Resize symbol.
			SymbolProperties props = this.Props;
			if(props != null)
			{
				// Scale is computed against the unscaled bounding box of the objects; a zero
				// bounding width or height makes the factor infinite or NaN.
				V2DBoundingBox bb = this.v2dObjects.GetBoundingBox();
				Vector3 scale = new Vector3();
				Vector3 translation = new Vector3();
				Vector3 rotation = new Vector3();
				Vector3 shearing = new Vector3();
				// Only the translation from the old matrix is kept; scale and rotation are rebuilt
				// from Props. Example: bbox 10x5 with Width 20, Height 5 gives scale (2, 1, 1).
				Matrix4.Decompose(transformation.Matrix, scale, translation, rotation, shearing);

				scale.x = props.Width  / bb.Width;
				scale.y = props.Height / bb.Height;
				scale.z = 1.0;
				rotation.x = 0.0;
				rotation.y = 0.0;
				// The angle is negated before it is used as the Z rotation; TransformToggleOffset
				// uses the same negation.
				rotation.z = -props.Angle;

				// Order matters: scale, then rotate, then move, so the symbol scales and turns
				// about its own origin before it is placed.
				transformation.Reset();
				transformation.Scale(scale);
				transformation.Rotate(rotation);
				transformation.Move(translation);

				// Refresh embedded text
				foreach(V2DObject current in this.v2dObjects)
				{
					V2DText text = current as V2DText;
					if(text != null)
					{
						// Embedded text is scaled by the vertical factor only, so the text height
						// follows the symbol height.
						text.Scale(scale.y);
					}
				}
			}
		}

		#endregion

		#region Deserialization...

		/// <summary>
        /// Called automatically after the deserialization finished to give us the opportunity to reinitialize member variables.
		/// </summary>
        public override void OnDeserializationFinished()
		{
			base.OnDeserializationFinished();

			// Rescale symbol.
			SymbolProperties props = this.Props;
			if(props != null)
			{
				// v2dObjects may still be null here if the reload has not run; then no text
				// rescaling happens.
				if(this.v2dObjects != null)
				{
					V2DBoundingBox bb = this.v2dObjects.GetBoundingBox();
					Vector3 scale = new Vector3();
					// Same factors as in OnAppliedData, but only the text is rescaled; the matrix
					// is taken as stored.
					scale.x = props.Width  / bb.Width;
					scale.y = props.Height / bb.Height;
					scale.z = 1.0;
                    foreach (V2DObject current in this.v2dObjects)
                    {
                        V2DText text = current as V2DText;
                        if (text != null)
                        {
                            text.Scale(scale.y);
                        }
                    }
				}
			}
		}

		#endregion
		
		#region Interface overrides

        /// <summary>
        /// Fills info object with all member variables to make them persistent.
        /// This method is called automatically when an object of this class is serialized. 
        /// </summary>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
            base.GetObjectData(info, context);

			info.AddValue("fileName", this.fileName);
            info.AddValue("ItemText", this.itemText);
		}

        /// <summary>
        /// Object initialization after serialization.
        /// Information from the info object is used to initialize and load fields with the file name, the toggle objects and the origin.
        /// </summary>
        public override void OnDeserialization(object sender)
        {
            base.OnDeserialization(sender);

            IGraphics2DLoader loader = (IOManager.IORegistry[CyFileType.Graphics2D].FindLoaderByExtension(fileName) as IGraphics2DLoader);
            if (loader == null)
            {
                throw new SerializationException(ResourceHelper.GetString("strCouldNotLoadSymbol2d"));
            }

            string absolute;
            // A relative stored name is resolved against the symbol default paths; an absolute one
            // is used as it is.
            if (PathListItem.IsRelativePath(this.fileName))
            {
                absolute = IOManager.IORegistry[CyFileType.Graphics2D].DefaultPaths.GetAbsolutePath(this.fileName);
            }
            else
            {
                absolute = this.fileName;
            }

            this.v2dObjects = loader.Load(absolute);
            if (this.v2dObjects != null)
            {
                this.v2dObjects.PromoteOwner(this);
            }

            // A missing file is an error, but a file that exists and loads as null leaves
            // v2dObjects null without throwing.
            if (this.v2dObjects == null)
            {
                if (
                    (absolute == null) ||
                    (absolute == string.Empty) ||
                    (File.Exists(absolute) == false))
                {
                    throw new SymbolFileNotFoundException(ResourceHelper.GetString("strCouldNotLoadSymbol2d"), this.fileName);
                }
            }
        }

		#endregion

        #region IToggleOffsetProvider Members

        public virtual bool AddToggleOffsets(Vector3List toggleOffsets, Modifications modification)
        {
            SymbolProperties props = this.Props;
            if (props != null)
            {
                // The four handles are the corners of the Width x Height rectangle centred on the
                // origin. Example: 20x10 gives (±10, ±5).
                toggleOffsets.Add(new Vector3(-0.5 * props.Width, -0.5 * props.Height, 0.0));
                toggleOffsets.Add(new Vector3(-0.5 * props.Width, 0.5 * props.Height, 0.0));
                toggleOffsets.Add(new Vector3(0.5 * props.Width, 0.5 * props.Height, 0.0));
                toggleOffsets.Add(new Vector3(0.5 * props.Width, -0.5 * props.Height, 0.0));
                return true;
            }
            return false;
        }

        public void TransformToggleOffset(Vector3 toggleOffset)
        {
            SymbolProperties props = this.Props;
            if (props != null)
            {
                // Corner offsets are turned by the symbol angle, with the same sign as the Z
                // rotation in OnAppliedData.
                Matrix4 rotImage = Matrix4.RotationZ(-props.Angle);
                if (this.IsViewSpecific)
                {
                    // For view-specific symbols the offset is applied in section-view coordinates
                    // and turned back into a world difference, so the handles match the drawn
                    // corners in that view.
                    ViewManSection viewMan = Application.ActiveViewMan as ViewManSection;
                    if (viewMan != null)
                    {
                        Vector3 wcVec = this.transformation.ExtractTranslate();
                        Vector3 vecVm = viewMan.WCtoViewManC(wcVec);
                        toggleOffset.Transform(rotImage);
                        vecVm += toggleOffset;
                        Vector3 newWcVec = viewMan.ViewManCtoWC(vecVm);
                        toggleOffset.CopyValuesFrom(newWcVec - wcVec);
                    }
                }
                else
                {
                    toggleOffset.Transform(rotImage);
                }
            }
        }

        #endregion

        #region ICustomTaskProvider Members

        public virtual bool AddCustomTasks(CustomTaskList customTasks)
        {
            if (customTasks == null)
            {
                throw new BaseArgumentNullException("customTasks");
            }

            const string SEPARATE_NAME = "strSeparateName";

            ViewMan viewMan = Application.ActiveViewMan;
            // The separate task is only offered in a 2D view.
            if ((viewMan != null) && (viewMan is ViewMan2D))
            {
                string sepName = string.Format(ResourceHelper.GetString(SEPARATE_NAME),
                    this.GetTypeName(TypeNameCase.Singular),
                    ResourceHelper.GetString("strPresentations"));
                int isepTask = customTasks.Add(new CustomTask(sepName, new EventHandler(this.Separate), Shortcut.None));
                return true;
            }
            return false;
        }

        #endregion

        #region IItemTextProvider Members

        public virtual String ItemText
        {
            get 
            {
                return this.itemText;
            }
            set
            {
                this.itemText = value;
            }
        }

        #endregion

        #region IRotatableInViewPlane Members

        /// <inheritdoc/>
        /// <remarks>The symbol is just a container that is placed on a 2D view. It handles the Rotation
        /// "by itself", i.e. by a simple propertiy modification of type BaseObject.Modificationss.Rotation.
        /// This function here is therefore empty (and not even used).</remarks>
        public void RotateInViewPlane(Vector3 center, double angle)
        {
        }

        #endregion
		
		#region Properties...

		///<summary>
		/// Get's the list of V2DObjects this symbol consists of.
		///</summary>
		public virtual V2DObjectList V2DObjects
		{
			get
			{
				return this.v2dObjects;
			}
		}

		///<summary>
		/// Call this to get the symbol specific properties.
		/// Change the properties and afterwards call <see cref="BaseObject.ApplyData"/> to notify BaseObject about the change.
		/// Changed values are used for the next object's creation as well.
		/// </summary>
        [AssignableProperty(typeof(ResourceHelper), "strCommonProps", AssignablePropertyType.LookAndFeel)]
        public virtual SymbolProperties Props
		{
			get
			{
				return base.objectProps.GetTypedObject(typeof(SymbolProperties)) as SymbolProperties;
			}
		}

		#endregion Properties...

        #region Custom task methods

        /// <summary>
        /// Event handler for the separate task; it does nothing without an active 2D view and view
        /// map.
        /// </summary>
        private void Separate(object sender, EventArgs eventArgs)
        {
            ViewMan2D viewMan2d = Application.ActiveViewMan as ViewMan2D;
            IViewMap viewMap = Application.ActiveViewMap;
            if ((viewMan2d == null) || (viewMap == null))
            {
                return;
            }
            this.SeparateToBaseObjects(viewMap, viewMan2d, true);
        }

        /// <summary>
        /// Separates the symbol into its single objects in new BaseObjects, and inserts them.
        /// </summary>
        public virtual void SeparateToBaseObjects(IViewMap viewMap, ViewMan2D viewMan2D, bool undo)
        {
            if (viewMap == null)
            {
                return;
            }
            if (viewMan2D == null)
            {
                return;
            }

            Document doc = this.objectDocument;
            if (doc == null)
            {
                return;
            }

            // Create undo entry
            string sepDesc = string.Format(ResourceHelper.GetString("strCreateUndoDesc"),
                this.GetTypeName(TypeNameCase.Singular),
                ResourceHelper.GetString("strPresentations"));
            if (undo)
            {
                // With undo on, creating the parts and removing the symbol are recorded as one
                // entry.
                doc.DocUndoManager.OpenEntry(UndoRedo.UndoManager.UndoType.Inserted, sepDesc);
            }

            // Transform items
            BaseObjectCollList itemList = new BaseObjectCollList();
            foreach (V2DObject v2dObj in this.v2dObjects)
            {
                BaseObject newItem = null;
                try
                {
                    // A V2DObject that fails to convert is logged and skipped, so the rest of the
                    // symbol is still split.
                    newItem = v2dObj.CreateBaseObject(viewMan2D);
                }
                catch (Exception e)
                {
                    Logging.Log(this, "Exception caught in BSymbol.Stack()", e.Message, LoggingType.ExceptionCaught);
                }

                if (newItem != null)
                {
                    // Each part gets the full symbol matrix, so it lands where it was drawn, with
                    // the symbol's scale and angle.
                    newItem.Transform(this.transformation.Matrix, false);
                    newItem.IsViewSpecific = this.IsViewSpecific;
                    itemList.Add(newItem);
                }
            }

            // Insert new items
            if (itemList.Count > 0)
            {
                try
                {
                    if (this.IsViewSpecific)
                    {
                        // View-specific symbols put their parts only into the current view map;
                        // others go onto the symbol's foil.
                        doc.InsertExclusively(itemList, viewMap, Document.UndoMode.CreateItem, true);
                    }
                    else
                    {
                        doc.Insert(itemList, objectFoil, Document.UndoMode.CreateItem, true);
                    }
                }
                catch (Exception e)
                {
                    Logging.Log(this, "Exception caught in BSymbol.Stack()", e.Message, LoggingType.ExceptionCaught);
                }
            }

            // End undo entry
            if (undo)
            {
                doc.DocUndoManager.CloseEntry();
            }

            // Delete old items
            doc.Remove(this);

        }

        #endregion
	}
}
