using System;
using System.Collections.Generic;
using System.Text;
using System.IO;
using System.Windows.Forms;

using Brivelin.CyCore;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.PrilaZo.Configuration;
using Brivelin.PrilaZo.IO;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;
using Brivelin.Preview;

using Brivelin.CyAEC.Elements.Roof;

namespace Brivelin.CyAEC.Elements.Openings
{
	#region BaseRoofWindowProperties

	/// <summary>
	/// Class BaseRoofWindowProperties
	/// </summary>
	[Serializable]
	public class BaseRoofWindowProperties : OpeningObjectProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider, ICyDialogPreviewProvider
	{
		#region Type

		/// <summary>
		/// Enum HeightPositionType
		/// </summary>
		public enum HeightPositionType
		{
			/// <summary>
			/// Flexible height position.
			/// </summary>
			Variable = 0,
			/// <summary>
			/// Fixed height position at roof crease, object relative - U profile to middle
			/// </summary>
			FixedParapet = 1,
			/// <summary>
			/// Fixed height position above roof, global - U profile base at clearance
			/// </summary>
			FixedClearance = 2,
		}

		/// <summary>
		/// Enum RevealSide
		/// </summary>
		public enum RevealSide{
			/// <summary>
			/// Left reveal side
			/// </summary>
			Left = 0,
			/// <summary>
			/// Right reveal side
			/// </summary>
			Right,
			/// <summary>
			/// Top reveal side
			/// </summary>
			Top,
			/// <summary>
			/// Bottom reveal side
			/// </summary>
			Bottom
		}
		
		#endregion

		#region Fields

		/// <summary>
		/// Defaults to Variable, in which UpdateHeightPosition recomputes both parapetHeight and
		/// clearanceHeight from the position instead of moving the window.
		/// </summary>
		BaseRoofWindowProperties.HeightPositionType heightPosition = BaseRoofWindowProperties.HeightPositionType.Variable;
		double clearanceHeight = 0.0;
		/// <summary>
		/// Indexed by RevealSide (Left 0, Right 1, Top 2, Bottom 3), so both arrays hold exactly
		/// four entries; the RevealTypes and RevealAngles setters keep that length by rejecting
		/// arrays of any other size.
		/// </summary>
		int[] revealTypes = new int[4];
		/// <summary>
		/// Passed to Util.Sin in UpdateReveals, one angle per RevealSide, used only where the
		/// matching reveal type is 1.
		/// </summary>
		double[] revealAngles = new double[4];
		bool revealTopHorizontal = false;
		bool revealBottomVertical = false;


		Preview.BrivelinPreview	preview3D = null;
        BaseRoofWindow			previewObject = null;

		#endregion

		#region Constructors

		/// <summary>
		/// Initializes a new instance of the <see cref="BaseRoofWindowProperties"/> class.
		/// </summary>
		public BaseRoofWindowProperties() : base(typeof(BaseRoofWindow), 0)
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="BaseRoofWindowProperties"/> class.
		/// </summary>
		/// <param name="source">The source.</param>
		public BaseRoofWindowProperties(BaseRoofWindowProperties source) : base(source)
		{
			// The null check runs after base(source) has already been called, so the base
			// constructor sees a null source first.
			if(source == null)
				throw new BaseArgumentNullException("source");
			// Copies into the arrays this instance already allocated, so the clone does not share
			// reveal arrays with the source.
			source.CopyObjectValuesTo(this);
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="BaseRoofWindowProperties"/> class.
		/// </summary>
		/// <param name="info">The info.</param>
		/// <param name="context">The context.</param>
		protected BaseRoofWindowProperties(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context)
		{
			// The keys here must match the ones written in GetObjectData; a stream without them
			// makes GetValue throw instead of falling back to a default.
			heightPosition		= (BaseRoofWindowProperties.HeightPositionType)info.GetValue("HeightPosition", typeof(BaseRoofWindowProperties.HeightPositionType));
			clearanceHeight		= (double)info.GetValue("ClearanceHeight", typeof(double));

			// These arrays replace the four-element ones from the field initializers, so their
			// length is whatever was stored.
			revealTypes			= (int[])info.GetValue("RevealTypes", typeof(int[]));
            revealAngles		= (double[])info.GetValue("RevealAngles", typeof(double[]));

			revealTopHorizontal	= (bool)info.GetValue("RevealTopHorizontal", typeof(bool));
			revealBottomVertical= (bool)info.GetValue("RevealBottomVertical", typeof(bool));
		}
		#endregion

		#region Methods

		/// <summary>
		/// Copies the values to.
		/// </summary>
		/// <param name="destination">The destination.</param>
		public override void CopyValuesTo(Brivelin.CyGUI.Base.CyDialogData destination)
		{
			if(destination == null)
				throw new BaseArgumentNullException("destination");

			// Copying onto itself is skipped, so no work is done and nothing is read from an
			// object that is being overwritten.
			if(destination == this)
				return;

			// destination _MUST_ be a derivative of BaseRoofWindowProperties
			BaseRoofWindowProperties properties = destination as BaseRoofWindowProperties;
			if(properties == null)
				throw new BaseArgumentException("strArgumentNotOfType", "destination");

			// The base values are copied first, then the roof-window-only fields.
			base.CopyValuesTo(properties);

			CopyObjectValuesTo(properties);
		}

	
		/// <summary>
		/// Adds all dialog pages.
		/// </summary>
		/// <param name="args">The <see cref="Brivelin.CyGUI.Base.CyDialogPageArgs" /> instance containing the event data.</param>
		/// <returns><c>true</c> if the dialog pages could be added, otherwise <c>false</c>.</returns>
		public bool AddDialogPages(CyDialogPageArgs args)
		{
			AddDialogPagesEventArgs e = new AddDialogPagesEventArgs(args);
			
			FireAddingDialogPages(e);
			FireAddedDialogPages(e);
			return true;
		}

		/// <summary>
		/// Reads the settings of the Defaults Dialog.
		/// </summary>
		/// <param name="eventArgs">The <see cref="Brivelin.CyGUI.Base.CyDialogDefaultsEventArgs"/> instance containing the event data.</param>
		/// <returns><c>true</c> if the properties where read sucessfully, otherwise <c>false</c>.</returns>
		public override bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			// If the base read fails, the whole read fails and none of the roof-window values are
			// loaded.
			if(base.ReadDefaults(eventArgs) == false)
				return false;

			CyConfigCategory category = eventArgs.ConfigCategory;
			if(category == null)
				return false;

			CyConfigOption option;
            // A missing option, or one with no value, leaves the current field unchanged, so older
            // configurations without these keys still read.
            option = category.Options["HeightPosition"];
			if (option != null && option.Value != null)
				heightPosition	= (BaseRoofWindowProperties.HeightPositionType)option.Value;
			

            option = category.Options["ClearanceHeight"];
            if (option != null && option.Value != null)
                clearanceHeight	= (double)option.Value;
			
            option = category.Options["RevealTypes"];
            // The stored array is assigned directly, not copied element by element, so its length
            // is not checked against the four RevealSide entries.
            if (option != null && option.Value != null)
				revealTypes	= (int[])option.Value;
			
            option = category.Options["RevealAngles"];
            if (option != null && option.Value != null)
				revealAngles	= (double[])option.Value;
			
            option = category.Options["RevealTopHorizontal"];
            if (option != null && option.Value != null)
				revealTopHorizontal = (bool)option.Value;
			
            option = category.Options["RevealBottomVertical"];
            if (option != null && option.Value != null)
				revealBottomVertical = (bool)option.Value;

			return true;
		}

		/// <summary>
		/// Writes the settings of the Defaults Dialog.
		/// </summary>
		/// <param name="eventArgs">The <see cref="Brivelin.CyGUI.Base.CyDialogDefaultsEventArgs"/> instance containing the event data.</param>
		/// <returns><c>true</c> if the properties where written sucessfully, otherwise <c>false</c>.</returns>
		public override bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			// The base result is not used; the return value depends only on the category check and
			// on PersistChanges.
			bool bRetVal = base.WriteDefaults(eventArgs);

			CyConfigCategory category = eventArgs.ConfigCategory;
			if(category == null)
				return false;

			CyConfigOption option;
            // The true argument asks for the option to be created when it does not exist yet.
            option = category.Options["HeightPosition", true];
			if(option != null)
				option.Value = heightPosition;

            option = category.Options["ClearanceHeight", true];
            if (option != null)
                option.Value = clearanceHeight;

            option = category.Options["RevealTypes", true];
            if (option != null)
                option.Value = revealTypes;

            option = category.Options["RevealAngles", true];
            if (option != null)
                option.Value = revealAngles;

            option = category.Options["RevealTopHorizontal", true];
            if (option != null)
                option.Value = revealTopHorizontal;

            option = category.Options["RevealBottomVertical", true];
            if (option != null)
                option.Value = revealBottomVertical;

			// Changes are written out once, after all options are set.
			return category.Configuration.PersistChanges();
		}

		#endregion	// methods
		#region ICyDialogPreviewProvider Members

		/// <summary>
		/// Gets or sets the preview3D.
		/// </summary>
		/// <value>The preview3D.</value>
		public BrivelinPreview Preview3D
		{
			get { return preview3D;}
			set { preview3D = value;}
		}

		/// <summary>
		/// Gets the preview object.
		/// </summary>
		/// <value>The preview object.</value>
		public object PreviewObject
		{
			get { return (object)previewObject;}
		}

		/// <summary>
		/// Creates the preview object.
		/// </summary>
		public void CreatePreviewObject()
		{
			// Without a preview control this does nothing, and no preview object is built.
			if(preview3D != null)
			{
				if(previewObject == null)
                    previewObject = new BaseRoofWindow(null, null, null, Vector3.negativeUnitY, base.DialogDataObjects, true);
				else
					previewObject.ApplyDataToObject(this, null);

				// add new scene node with transformation
				ISceneNode sceneObject = previewObject.GetVisualizationObject();
				// The scene is cleared only when there is a new node to show, so a null
				// visualization leaves the previous preview visible.
				if(sceneObject != null)
				{
					preview3D.Scene.ClearScene();
					preview3D.Scene.AddObject(sceneObject);
					// ShowAll fits the view to the object on creation, while UpdatePreviewObject
					// only calls Refresh and so keeps the user's camera.
					preview3D.ShowAll();
				}
			}
		}

		/// <summary>
		/// Updates the preview object.
		/// </summary>
        /// <param name="eventArgs">The <see cref="Brivelin.CyGUI.Base.CyDialogChangeEventArgs"/> instance containing the event data.</param>
		public void UpdatePreviewObject(CyDialogChangeEventArgs eventArgs)
		{
			if(preview3D != null)
			{
				if(previewObject == null)
                    previewObject = new BaseRoofWindow(null, null, null, Vector3.negativeUnitY, base.DialogDataObjects, true);
				else					
                    previewObject.ApplyDataToObject(this, eventArgs);

				// add new scene node with transformation
				ISceneNode sceneObject = previewObject.GetVisualizationObject();
				if(sceneObject != null)
				{
					preview3D.Scene.ClearScene();
					preview3D.Scene.AddObject(sceneObject);
					preview3D.Refresh();
				}
			}
		}

		#endregion

		#region ICloneable Members

		/// <summary>
		/// Creates a new object that is a copy of the current instance.
		/// </summary>
		/// <returns>
		/// A new object that is a copy of this instance.
		/// </returns>
		public override object Clone()
		{
			return new BaseRoofWindowProperties(this);
		}

		#endregion
		#region ISerializable Members

		/// <summary>
		/// Populates a <see cref="T:System.Runtime.Serialization.SerializationInfo"/> with the data needed to serialize the target object.
		/// </summary>
		/// <param name="info">The <see cref="T:System.Runtime.Serialization.SerializationInfo"/> to populate with data.</param>
		/// <param name="context">The destination (see <see cref="T:System.Runtime.Serialization.StreamingContext"/>) for this serialization.</param>
		public override void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
		{
			base.GetObjectData(info, context);

            info.AddValue("HeightPosition", (object)heightPosition);
            info.AddValue("ClearanceHeight", clearanceHeight);

			info.AddValue("RevealTypes", (object)revealTypes);
			info.AddValue("RevealAngles", (object)revealAngles);

			info.AddValue("RevealTopHorizontal", revealTopHorizontal);
			info.AddValue("RevealBottomVertical", revealBottomVertical);
		}

		#endregion

		#region methods

		/// <summary>
		/// Updates the height position.
		/// </summary>
		/// <param name="roofCrease">The <see cref="RoofCrease"/> isntance.</param>
		/// <param name="currentPosition">The current position or the InnerProfileOrigin.</param>
		/// <param name="workingPlaneLevel">The working plane level.</param>
		/// <returns>The roofCrease instance.</returns>
		public RoofCrease UpdateHeightPosition(RoofCrease roofCrease, ref Vector3 currentPosition, double workingPlaneLevel)
		{
			// Without a crease or position nothing can be measured, and the crease is returned
			// unchanged.
			if(roofCrease == null || currentPosition == null)
				return roofCrease;

			// get parent opening
			BaseOpening parentOpening = base.Parent as BaseOpening;
			if(parentOpening == null)
				return roofCrease;

			// initialize some vectors
			Vector3 basePoint = new Vector3(currentPosition);
			Vector3 refNormal = new Vector3(parentOpening.RefNormal);
			Vector3 roofDirection = new Vector3(refNormal);
			// Keeps the horizontal x/y of the reference normal and sets z to the sine of the
			// pitch, so moving along this vector changes height by roofDirection.z per unit.
			roofDirection.z = Util.Sin(roofCrease.Pitch);

			Vector3 invDirection = roofDirection.Inverted();
			Vector3 invNormal = refNormal.Inverted();

			// Separate copy, because CalcPos and CalcNeg are given this vector while
			// currentPosition may be moved.
			Vector3 newBasePoint = new Vector3(currentPosition);

			// save values
			switch (heightPosition)
			{
				case HeightPositionType.FixedParapet:
					// FixedParapet keeps parapetHeight and moves the window along the roof to
					// reach it. Example: wanted 1.0, measured 0.8 and roofDirection.z 0.5 give dh
					// = 0.4 along the roof.
					double parapetValue = CalcPos(parentOpening, newBasePoint, workingPlaneLevel, invDirection, invNormal);
					if(!Util.NearEqual(parapetHeight, parapetValue))
					{
						// calculate new z difference
						double dh = (parapetHeight - parapetValue) / roofDirection.z;
						currentPosition = currentPosition + roofDirection * dh;
						
						// The base point is re-synced so that the clearance is measured at the
						// moved position.
						newBasePoint.CopyValuesFrom(currentPosition);
					}
				
					clearanceHeight = CalcNeg(parentOpening, newBasePoint, workingPlaneLevel, roofDirection, refNormal);
					break;

				case HeightPositionType.FixedClearance:
					// FixedClearance is the mirror case: clearanceHeight is held and parapetHeight
					// follows.
					double clearanceValue = CalcNeg(parentOpening, newBasePoint, workingPlaneLevel, roofDirection, refNormal);
					if(!Util.NearEqual(clearanceHeight, clearanceValue))
					{
						// calculate new z difference
						double dh = (clearanceHeight - clearanceValue) / roofDirection.z;
						currentPosition = currentPosition + roofDirection * dh;
						newBasePoint.CopyValuesFrom(currentPosition);
					}

					parapetHeight = CalcPos(parentOpening, newBasePoint, workingPlaneLevel, invDirection, invNormal);
					break;

				default:
					// Variable mode never moves the window and only reports both heights for the
					// current position.
					parapetHeight = CalcPos(parentOpening, newBasePoint, workingPlaneLevel, invDirection, invNormal);
					clearanceHeight = CalcNeg(parentOpening, newBasePoint, workingPlaneLevel, roofDirection, refNormal);
					break;
			}
			
			// update height position
			if(!currentPosition.NearEqual(basePoint))
			{
				// get roof object
				BaseRoof parentRoof = roofCrease.ParentSection.ParentObject as BaseRoof;
				if(parentRoof != null)
				{
					roofCrease = parentRoof.GetRoofCreaseAtPos(currentPosition);
				}
			}

			return roofCrease;
		}

        /// <summary>
        /// Shifts each profile edge inward by its reveal offset. Each edge is sorted into left,
        /// top, right or bottom by which of its dx and dy is larger and by its direction of travel.
        /// </summary>
        internal void UpdateReveals(Poly2 profile, double offset, double pitch)
		{
			// An empty profile is left unchanged.
			if(profile.EdgeCount < 1)
				return;

			Line2 tempLine = new Line2();
			double[] offsets = new double[profile.EdgeCount];

			for(int i=0; i<profile.EdgeCount; i++)
			{
				profile.GetEdge(i, tempLine);

				double angle;
				double dx = tempLine.p2.x-tempLine.p1.x;
				double dy = tempLine.p2.y-tempLine.p1.y;
				if((dx < 0.0 && dy > 0.0 && dy > Math.Abs(dx)) || (dx >= 0.0 && dy > 0.0 && dy > dx))
				{
					// left segment
					angle = 0.0;
					if(revealTypes[(int)RevealSide.Left] == 1)      
                        angle = Util.Sin(revealAngles[(int)RevealSide.Left]) * offset;

					// The sign is negated so MoveEdgesParallelEx moves the edge by -angle, the
					// opposite way to a positive offset.
					offsets[i] = -angle;
				}
				else if((dx > 0.0 && dy > 0.0 && dx > dy) || (dx > 0.0 && dy <= 0.0 && dx > Math.Abs(dy)))
				{
					// top segment
					angle = 0.0;
					if(revealTypes[(int)RevealSide.Top] == 1)
                        angle = Util.Sin(revealAngles[(int)RevealSide.Top]) * offset;

					// consider specified bottom/top angle
					if(revealTopHorizontal)
                        angle = offset / Util.Tan(pitch);

					offsets[i] = -angle;
				}
				else if((dx > 0.0 && dy < 0.0 && dx < Math.Abs(dy)) || (dx <= 0.0 && dy < 0.0 && Math.Abs(dx) < Math.Abs(dy)))
				{
					// right segment
					angle = 0.0;
					if(revealTypes[(int)RevealSide.Right] == 1)
                        angle = Util.Sin(revealAngles[(int)RevealSide.Right]) * offset;

					offsets[i] = -angle;
				}
				else
				{
					// bottom segment
					angle = 0.0;
					if(revealTypes[(int)RevealSide.Bottom] == 1)
                        angle = Util.Sin(revealAngles[(int)RevealSide.Bottom]) * offset;
					
					// consider specified bottom/top angle
					if(revealBottomVertical)
                        angle = offset * Util.Tan(pitch);

					offsets[i] = -angle;
				}
			}

			bool bRetVal = profile.MoveEdgesParallelEx(offsets);
		}

		/// <summary>
		/// Despite the name, this returns the parapet height measured at the parent's current
		/// translation, with no reveal changes.
		/// </summary>
		internal double UpdateReveals()
		{
			// get parent opening
            BaseRoofWindow parentOpening = base.Parent as BaseRoofWindow;
			if(parentOpening == null)
				return 0.0;

			// initialize some vectors
			Vector3 roofDirection = new Vector3(parentOpening.RefNormal);
            // Needs ParentRoofCrease to be set on the parent window; only a null parent is
            // checked.
            roofDirection.z = Util.Sin(parentOpening.ParentRoofCrease.Pitch);
			
			Vector3 invDirection = roofDirection.Inverted();
			Vector3 invNormal = parentOpening.RefNormal.Inverted();

			Vector3 pos = parentOpening.Transformation.ExtractTranslate();
			
			double workingPlaneLevel = 0.0;
			// Without a foil the level is measured from z = 0.
			if(parentOpening.Foil != null)
				workingPlaneLevel = parentOpening.Foil.WorkingPlane.PlanePoint.z;

			return CalcPos(parentOpening, pos, workingPlaneLevel, invDirection, invNormal);
		}
		
		/// <summary>
		/// Returns the clearance height at the parent's current position, measured the same way as
		/// UpdateReveals().
		/// </summary>
		internal double UpdateClearance()
		{
			// get parent opening
			BaseRoofWindow parentOpening = base.Parent as BaseRoofWindow;
			if(parentOpening == null)
				return 0.0;

			// initialize some vectors
			Vector3 roofDirection = new Vector3(parentOpening.RefNormal);
			roofDirection.z = Util.Sin(parentOpening.ParentRoofCrease.Pitch);
			
			Vector3 pos = parentOpening.Transformation.ExtractTranslate();
			
			double workingPlaneLevel = 0.0;
			if(parentOpening.Foil != null)
				workingPlaneLevel = parentOpening.Foil.WorkingPlane.PlanePoint.z;

			
			return CalcNeg(parentOpening, pos, workingPlaneLevel, roofDirection, parentOpening.RefNormal);
		}

		/// <summary>
		/// Returns the z coordinate the window should have so that the fixed height (parapet or
		/// clearance) is met; in Variable mode it returns the matrix origin z unchanged.
		/// </summary>
		internal double UpdateReveals(double workingPlaneLevel)
		{
			// get parent opening
            BaseRoofWindow parentOpening = base.Parent as BaseRoofWindow;
			if(parentOpening == null)
				return 0.0;

			// initialize some vectors
			Vector3 roofDirection = new Vector3(parentOpening.RefNormal);
			roofDirection.z = Util.Sin(parentOpening.ParentRoofCrease.Pitch);
			
			Vector3 invDirection = roofDirection.Inverted();
			Vector3 invNormal = parentOpening.RefNormal.Inverted();

			Vector3 pos = parentOpening.Transformation.ExtractTranslate();
			
			switch (heightPosition)
			{
				case HeightPositionType.FixedParapet:
				{
					double parapetValue = CalcPos(parentOpening, pos, workingPlaneLevel, invDirection, invNormal);
					// Moves z by the full height difference, unlike UpdateHeightPosition, which
					// moves along the roof direction.
					return pos.z + (parapetHeight - parapetValue);
				}
				case HeightPositionType.FixedClearance:
				{
					double clearanceValue = CalcNeg(parentOpening, pos, workingPlaneLevel, roofDirection, parentOpening.RefNormal);
					return pos.z + (clearanceHeight - clearanceValue);
				}
				default:
					return parentOpening.Transformation.Matrix.Origin.z;
			}
		}

		#endregion	// methods
		#region properties

		/// <summary>
		/// Gets or sets the file which stores the 3D-representation.
		/// </summary>
		/// <value>The file which stores the 3D-representation.</value>
		[AssignablePropertyAttribute(typeof(ResourceHelper), "strObjectFile", AssignablePropertyType.BrowserEditor)]
		public override string ObjectFile
		{
			get
			{
				// objectFile is stored relative to the roof-windows category paths and resolved to
				// an absolute path on every read.
				IFileTypeCategory fileTypeCategory = IOManager.IOCategories[AECCategoryType.RoofWindows];
				if(fileTypeCategory != null)
					return fileTypeCategory.DefaultPaths.GetAbsolutePath(objectFile);

				return objectFile;
			}
			set
			{
				// Paths that do not exist are ignored without an error, and the previous file is
				// kept.
				if(File.Exists(value))
				{
					IFileTypeCategory fileTypeCategory = IOManager.IOCategories[AECCategoryType.RoofWindows];
					if(fileTypeCategory!= null)
					{
						objectFile = fileTypeCategory.DefaultPaths.GetRelativePath(value);
						// Falls back to the absolute path when it cannot be made relative to the
						// category paths.
						if(objectFile == null)
							objectFile = value;
					}
					else
						objectFile = value;
				}
			}
		}

		/// <summary>
		/// Gets or sets the height position.
		/// </summary>
		/// <value>The height position.</value>
		[AssignablePropertyAttribute(typeof(ResourceHelper), "strHeightPositionType", AssignablePropertyType.BrowserEditor)]
		public BaseRoofWindowProperties.HeightPositionType HeightPosition
		{
			get { return heightPosition; }
			set { heightPosition = value; }
		}

		/// <summary>
		/// Gets or sets the clearance height.
		/// </summary>
		/// <value>The clearance height.</value>
		[AssignablePropertyAttribute(typeof(ResourceHelper), "strClearanceHeight", AssignablePropertyType.BrowserEditor)]
		public double ClearanceHeight
		{
			get { return clearanceHeight; }
			set { clearanceHeight = value; }
		}

		/// <summary>
		/// Gets / sets the reveal types (0 - flat, 1 - angle).
		/// </summary>
		[AssignablePropertyAttribute(typeof(ResourceHelper), "strRevealTypes", AssignablePropertyType.BrowserEditor)]
		public int[] RevealTypes
		{
			get { return revealTypes; }
			set
			{
				// value must have same size
				if(revealTypes.Length != value.Length)
					return;

				for(int i=0; i<revealTypes.Length; i++)
					revealTypes[i] = value[i];
			}
		}

		/// <summary>
		/// Gets / sets the reveal angles.
		/// </summary>
		[AssignablePropertyAttribute(typeof(ResourceHelper), "strRevealAngles", AssignablePropertyType.BrowserEditor)]
		public double[] RevealAngles
		{
			get { return revealAngles; }
			set
			{
				// value must have same size
				if(revealAngles.Length != value.Length)
					return;

				for(int i=0; i<revealAngles.Length; i++)
					revealAngles[i] = value[i];
			}
		}

		/// <summary>
		/// Gets or sets the reveal top horizontal.
		/// </summary>
		/// <value>The reveal top horizontal.</value>
		[AssignablePropertyAttribute(typeof(ResourceHelper), "strRevealTopHorizontal", AssignablePropertyType.BrowserEditor)]
		public bool RevealTopHorizontal
		{
			get { return revealTopHorizontal; }
			set { revealTopHorizontal = value; }
		}

		/// <summary>
		/// Gets or sets the reveal bottommost vertical.
		/// </summary>
		/// <value>The reveal bottommost vertical.</value>
		[AssignablePropertyAttribute(typeof(ResourceHelper), "strRevealBottomVertical", AssignablePropertyType.BrowserEditor)]
		public bool RevealBottomVertical
		{
			get { return revealBottomVertical; }
			set { revealBottomVertical = value; }
		}

		internal override string DefaultObjectFile
		{
			get { return string.Format(@"%{0}%\Resources\Objects\RoofWindow_600x900.cyo", ResourceHelper.GetString("strModelBrowserObjectLibrary")); }
		}
		#endregion	// properties
		#region private methods

		private void CopyObjectValuesTo(BaseRoofWindowProperties properties)
		{
			properties.heightPosition = heightPosition;
			properties.clearanceHeight = clearanceHeight;

			// Array.CopyTo needs the destination to be at least as long as the source, so the
			// destination's arrays must not be shorter.
			revealTypes.CopyTo(properties.revealTypes, 0);
			revealAngles.CopyTo(properties.revealAngles, 0);
			 
			properties.revealTopHorizontal = revealTopHorizontal;
			properties.revealBottomVertical = revealBottomVertical;
		}
		
		/// <summary>
		/// Calculates the positive sub profile offset.
		/// </summary>
		/// <param name="parentOpening">The parent opening.</param>
		/// <param name="basePos">The base pos.</param>
		/// <param name="levelHeight">Height of the level.</param>
		/// <param name="invRoofDirection">The inv roof direction.</param>
		/// <param name="invNormal">The inv normal.</param>
		/// <returns>The offset.</returns>
		private double CalcPos(BaseOpening parentOpening, Vector3 basePos, double levelHeight, Vector3 invRoofDirection, Vector3 invNormal)
		{
			// Any null argument gives 0 instead of throwing.
			if(parentOpening == null || basePos == null || invRoofDirection == null || invNormal == null)
				return 0.0;

			// Walks half the window height down the roof, then through half the parent depth plus
			// the outside extra depth along the inverted normal, and measures that point's z above
			// the level.
			basePos += invRoofDirection * (0.5 * height);
			basePos += invNormal * (0.5 * parentOpening.ParentDepth + parentOpening.ParentDeeperOutside);

			return basePos.z - levelHeight;
		}

		/// <summary>
		/// Calculates the negative sub profile offset.
		/// </summary>
		/// <param name="parentOpening">The parent opening.</param>
		/// <param name="basePos">The base pos.</param>
		/// <param name="levelHeight">Height of the level.</param>
		/// <param name="roofDirection">The roof direction.</param>
		/// <param name="normal">The normal.</param>
		/// <returns>The offset.</returns>
		private double CalcNeg(BaseOpening parentOpening, Vector3 basePos, double levelHeight, Vector3 roofDirection, Vector3 normal)
		{
			if(parentOpening == null || basePos == null || roofDirection == null || normal == null)
				return 0.0;

			// The mirror of CalcPos: half the height up the roof and through the inside depth
			// along the normal.
			basePos += roofDirection * (0.5 * height);
			basePos += normal * (0.5 * parentOpening.ParentDepth + parentOpening.ParentDeeperInside);

			return basePos.z - levelHeight;
		}

		#endregion
	}

	#endregion
}
