#region " using "
using System;
using System.Drawing;
using System.Text;
using System.Runtime.Serialization;
using System.Diagnostics;
using NineRays.Obfuscator;


using Brivelin.CyCore;
using Brivelin.CyCore.Text;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Graphics2D;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.PrilaZo.Configuration;

using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;

// 2D classes
using Brivelin.CyCore.V2D;
using Brivelin.PlugIns.PsiTherm.V2D;

// 3D classes

using Brivelin.CyGUI.Drawing;
using Brivelin.CyGUI.Base;


using Brivelin.PlugIns.PsiTherm.Elements;
using Brivelin.CyAEC;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Materials;

#endregion

namespace Brivelin.PlugIns.PsiTherm.Elements.SuperElements
{
	#region " class Shape2DProperties "

	/// <summary>
	/// This class is derived from <see cref="Brivelin.CyAEC.Elements.AECProperties"/> and contains the properties 
	/// for the shape of a 2D element. The class is derived from ICloneable because it contains a deep Clone method.
	/// It is derived from ISerializable because it uses a custom serialization. The class
	/// is derived from <see cref="Brivelin.CyGUI.Base.ICyDialogPageProvider"/> to create dialog pages containing controls to 
	/// allow the user to change the properties.
	/// The class is derived from <see cref="Brivelin.CyGUI.Base.ICyDialogDefaultsProvider"/> to save and load user defined
	/// default settings.
	/// </summary>
	[Serializable]
	public class Shape2DProperties : AECProperties, ICloneable, ISerializable, ICyDialogPageProvider, ICyDialogDefaultsProvider
	{	
		#region " available shape types "

		/// <summary>
		/// Available shape types.
		/// </summary>
		public enum eShapeType
		{
			/// <summary>
			/// Rectangular shape
			/// </summary>
			rect=0, 

			/// <summary>
			/// Ellipse shape.
			/// </summary>
			ellipse=1, 

			/// <summary>
			/// A double T shape.
			/// </summary>
			doubleT=2,	
		}

		#endregion
		#region  " constants "

		/// <summary>
		/// The minimum dimension for width and height once should choose for vectorization can be.
		/// Width and Height are cut off at this minimum when they are smaller.
		/// </summary>
		public const double MIN_WIDTH = 0.0001;

		/// <summary>
		/// The minimum dimension for width and height once should choose for vectorization can be.
		/// Width and Height are cut off at this minimum when they are smaller.
		/// </summary>
		public const double MIN_HEIGHT = 0.0001;
		#endregion
		#region " private fields "

		/// <summary>
		/// Stored, copied and kept as a default, but GetShapePoly does not use it.
		/// </summary>
		private double wallThickness;
		private double width = 0.1;
		private double height = 0.1;
		
		eShapeType shapeType;

		/// <summary>
		/// For doubleT this is the height of each flange, measured inward from the top and bottom
		/// edges.
		/// </summary>
		double flangeThickness =  0.01;

		/// <summary>
		/// For doubleT this is the full width of the web, which is centred on x = 0.
		/// </summary>
		double webThickness =  0.01;

		#endregion

		#region " constructors "

		/// <summary>
		/// Creates a new instance of the Shape2DProperties class from the given parameters.
		/// </summary>
		/// <param name="baseObjectType">The type of the underlying base object the properties are for.</param>
		/// <param name="subType">The sub type the underlying base object has.</param>
		public Shape2DProperties(Type baseObjectType, int subType) 
			: base(baseObjectType, subType){ ; }

		/// <summary>
		/// Creates a new instance of the Shape2DProperties class from the given parameters.
		/// </summary>
		/// <param name="source">The Shape2DProperties object to be used as source when copying the values into the newly created instance's fields.</param>
		public Shape2DProperties(Shape2DProperties source) 
			: base(source)
		{
			// Implicit copy from source BaseProperties object to this object
			source.CopyValues(this);
		}
		#endregion

		#region " ISerializable Members for serialization "

		/// <summary>
		/// Initializes a new instance of the Shape2DProperties class.
		/// This constructor is for serialization purpose only. 
		/// </summary>
		/// <param name="info">The SerializationInfo from which the properties are deserilized.</param>
		/// <param name="context">The StreamingContext that containes the context for deserialization.</param>
		protected Shape2DProperties(SerializationInfo info, StreamingContext context) : base(info, context)
		{
            // These key names are part of the saved file format and must match GetObjectData. The
            // web thickness is stored under "WallEndThickness" and the flange thickness under
            // "CrossCutTopWidth". Renaming a key makes older documents fail to load.
            this.shapeType = (eShapeType)info.GetValue("eShapeType", typeof (eShapeType));
			width = (double)info.GetValue("CrossCutWidth", typeof(double)); 
			height = (double)info.GetValue("CrossCutHeight", typeof(double));
            
            this.wallThickness = (double)info.GetValue("WallThickness", typeof(double));
            
            this.webThickness = (double)info.GetValue("WallEndThickness", typeof(double));
            this.flangeThickness = (double)info.GetValue("CrossCutTopWidth", typeof(double));
		}
		#endregion 

		#region " properties "

		/// <summary>
		/// Gets or sets the width of the supercross-section.
		/// </summary>
		public double Width
		{
			get { return this.width; }
			set { this.width = value; }
		}

		/// <summary>
		/// Gets or sets the height of the supercross-section.
		/// </summary>
		public double Height
		{
			get { return this.height; }
			set { this.height = value; }
		}

		/// <summary>
		/// Gets/Sets the supercross-section's shape type
		/// </summary>
		public Shape2DProperties.eShapeType ShapeType
		{
			get { return this.shapeType; }
			set { this.shapeType = value; }
		}

		/// <summary>
		/// Gets/Sets the shape's flange thickness
		/// </summary>
		public double FlangeThickness
		{
			get { return flangeThickness; }
			set { this.flangeThickness = value; }  
		}

		/// <summary>
		/// Gets/Sets the shape's web thickness
		/// </summary>
		public double WebThickness
		{
			get { return webThickness; }
			set { this.webThickness = value; }
		}


		/// <summary>
		/// Gets/Sets the shape's wall thickness
		/// </summary>
		public double WallThickness
		{
			get { return wallThickness; }
			set { this.wallThickness = value; }
		}



		#endregion

		#region " ISerializable Members "

		/// <summary>
		/// Populates a SerializationInfo with the data needed to serialize the target object.
		/// </summary>
		/// <param name="info">The SerializationInfo to populate with data.</param>
		/// <param name="context">The destination for this serialization.</param>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// The base must write first so its entries sit beside these keys. The key names must
			// stay exactly as the deserialization constructor reads them.
			base.GetObjectData(info, context);

			info.AddValue("eShapeType", shapeType);
			
			info.AddValue("CrossCutWidth", width);
			info.AddValue("CrossCutHeight", height);
            info.AddValue("WallThickness", wallThickness);
			info.AddValue("WallEndThickness", webThickness);
			info.AddValue("CrossCutTopWidth", flangeThickness);
        }
		#endregion
		#region " ICloneable Members "

		/// <summary>
		/// Creates a deep copy of this object.
		/// </summary>
		/// <returns>Returns a reference to the newly created copy.</returns>
		public override object Clone()
		{
			// Use the copy constructor to create a deep copy
			return new Shape2DProperties(this);
		}
		#endregion

		#region " method CreateDefaultMaterials "
		/// <summary>
		/// Creates the default materials for this properties object. If a valid default property
		/// name for the underlying object type can be found in the configuration database
		/// the referred master will be used to create a default material. 
		/// If no valid default configuration setting exists Master.DEFAULT_NAME will be used.
		/// </summary>
		public override void CreateDefaultMaterials()
		{
			// The visual materials are disposed before the list is cleared, because after Clear
			// the entries can no longer be reached to dispose them.
			if(this.Materials != null)
			{
				if(this.Materials.Count > 0)
				{
					this.Materials.DisposeVisuMaterials();
					this.Materials.Clear();
				}
			}

			AECMaterial material = AECManager.MaterialDatabase.CreateMaterial(
				AECManager.MaterialDatabase.GetDefaultMaterialName("GlassesGeneral")
				, false, true);

			if(material != null)
			{
				// If the database returns no material, the list stays empty. ReadDefaults then
				// calls this again the next time it runs.
				int dummy = this.Materials.Add(material);
			}
		}
		#endregion

		#region " internal methods "

		/// <summary>
		/// Copies only the fields declared in this class. Base fields are copied by the base
		/// constructor or by base.CopyValuesTo.
		/// </summary>
		private void CopyValues(Shape2DProperties destination)
		{
			destination.shapeType	= this.shapeType;
			destination.width		= this.width;
			destination.height		= this.height;

            destination.wallThickness = this.wallThickness; // [m]
			destination.webThickness = this.webThickness; // [m]
			destination.flangeThickness	= this.flangeThickness; // [m]
		}
		#endregion


		#region " ICyDialogData Members "

		/// <summary>
		/// Copies the fields and properties of the private fields and public properties to the specified destination dialog
		/// data object.
		/// </summary>
		/// <param name="destination">A <see cref="CyDialogData"/> object used to return the results of the copy operation.</param>
		/// <exception cref="BaseArgumentNullException">Is thrown if the given destination dialog data object is null.</exception>
		/// <exception cref="BaseArgumentException">Is thrown if the given destination dialog data object is not of type <see cref="Shape2DProperties"/>.</exception>

		public override void CopyValuesTo(CyDialogData destination)
		{
			if (destination == null)
			{
				throw new BaseArgumentNullException(A.TF.L(26066));
			}
			
			// Copying onto itself is a no-op, so the base copy is never run on the same instance.
			if (destination == this)
			{
				return;
			}

			Shape2DProperties ObjProps = destination as Shape2DProperties;

			if (ObjProps == null)
			{
				throw new BaseArgumentException(A.TF.L(67387), A.TF.L(26066));
			}

			// The base values go first, then this class's own fields.
			base.CopyValuesTo(destination);
			
			CopyValues(ObjProps);
		}

		#endregion

		#region " ICyReconstructReferences implementation "

		/// <summary>
		/// In this method you can reconstruct non serializable or non serialized references
		/// which is needed for instance after doing a copy/paste operation within the same view. 
		/// This method is used to avoid we write a specific paste method.<br></br> 
		/// Together with the OnDeconstructReferences method it would allow
		/// to implement an undo mechanism for delete, copy/paste or cut/paste operations. <br></br>
		/// </summary>
		public override void OnReconstructReferences()
		{
			try
			{
				base.OnReconstructReferences ();
			}
			catch (Exception e)
			{
				// Only the stack trace is logged. A failure in the base does not stop the caller.
				Logging.Log (this, e.StackTrace, LoggingType.Error);
			}
		}

		#endregion		

		#region " ICyDialogPageProvider Members "

		/// <summary>
		/// Adds one or more <see cref="CyUtil.Base.ICyDialogPage">dialog pages</see> to the
		/// specified dialog page collection.
		/// </summary>
		/// <param name="args">A <see cref="CyDialogPageArgs"/> object containg the information to add a 
		/// <see cref="CyUtil.Base.ICyDialogPage"/> object to the specified dialog page collection.</param>

		public bool AddDialogPages(CyDialogPageArgs args)
		{
			// The same event args object is passed to both events, so handlers of the "added"
			// event see what the "adding" handlers put in.
			AddDialogPagesEventArgs eventArgs = new AddDialogPagesEventArgs(args);
			
			FireAddingDialogPages(eventArgs);
			FireAddedDialogPages (eventArgs);
			
			return true;
		}
		#endregion

		#region " ICyDialogDefaultsProvider implementation "

		/// <summary>
		/// Reads the user defined defaults from the given configuration category and applies them to the data.
		/// </summary>
		/// <param name="eventArgs">The event data holding the configuration category to read the data from.</param>
		/// <returns>Returns <c>true</c> if the data has been successfully updated otherwise <c>false</c>.</returns>
		public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
            
            // Every option is optional. A missing option or a null value leaves the current field
            // unchanged, and a value of the wrong type throws and makes the method return false.
            try
			{
				bool bReadOK = false;

				CyConfigCategory category = eventArgs.ConfigCategory;

				if(category != null)
				{
					CyConfigOption coption;

					coption = category.Options[A.TF.L(67261), false];
					if (coption != null)
					{
						if (coption.Value != null)
							this.ShapeType = (eShapeType) coption.Value;
					}
					coption = category.Options[A.TF.L(67280), false];
					if (coption != null)
					{
						if (coption.Value != null)
							this.width = (double)coption.Value;
					}
					coption = category.Options[A.TF.L(67291), false];
					if (coption != null)
					{
						if (coption.Value != null)
							this.height = (double)coption.Value;
					}
					coption = category.Options[A.TF.L(67304), false];
					if (coption != null)
					{
						if (coption.Value != null)
							this.wallThickness = (double)coption.Value;
					}
					coption = category.Options[A.TF.L(67331), false];
					if (coption != null)
					{
						if (coption.Value != null)
							this.webThickness = (double)coption.Value;
					}
					coption = category.Options[A.TF.L(67356), false];
					if (coption != null)
					{
						if (coption.Value != null)
							this.flangeThickness = (double)coption.Value;
					}

					
					// True means a category was present, even if no option in it was found.
					bReadOK = true;
				}

				// Default materials are also created when no category exists, so the properties
				// never end up without a material after defaults are read.
				if(this.Materials.Count == 0)
				{
					this.CreateDefaultMaterials();
				}

				return bReadOK;
			}
			catch(Exception e)
			{
				Logging.Log(this, e.StackTrace, LoggingType.Error);
				return false;
			}
			
		}

		/// <summary>
		/// Writes the user defaults to the given configuration category.
		/// </summary>
		/// <param name="eventArgs">The event data holding the configuration category to write the data to.</param>
		/// <returns>Returns <c>true</c> if the defaults has been successfully saved otherwise <c>false</c>.</returns>
		public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			// Passing true creates missing options. An option is only overwritten when its current
			// value is non-null.
			try
			{
				CyConfigCategory category = eventArgs.ConfigCategory;

				if(category != null)
				{
					CyConfigOption coption;

					coption = category.Options[A.TF.L(67261), true];
					if (coption != null)
					{
						if (coption.Value != null)
							coption.Value = this.ShapeType;
					}
					coption = category.Options[A.TF.L(67280), true];
					if (coption != null)
					{
						if (coption.Value != null)
							coption.Value = this.width;
					}
					coption = category.Options[A.TF.L(67291), true];
					if (coption != null)
					{
						if (coption.Value != null)
							coption.Value = this.height;
					}
					coption = category.Options[A.TF.L(67304), true];
					if (coption != null)
					{
						if (coption.Value != null)
							coption.Value = this.wallThickness;
					}
					coption = category.Options[A.TF.L(67331), true];
					if (coption != null)
					{
						if (coption.Value != null)
							coption.Value = this.webThickness;
					}
					coption = category.Options[A.TF.L(67356), true];
					if (coption != null)
					{
						if (coption.Value != null)
							coption.Value = this.flangeThickness;
					}

					
					return true;
				}

				return false;

			}
			catch(Exception e)
			{
				Logging.Log(this, e.StackTrace, LoggingType.Error);
				return false;
			}
		}
		#endregion

		#region " other methods "

		/// <summary>
		/// Adds the snap offsets of this shape (center and outline points) to the given collection.
		/// </summary>
		/// <param name="toggleOffsets">The collection to place the offsets in.</param>
		public void AddToggleOffsets(Vector3List toggleOffsets)
		{
			// Adds the centre of the bounding box first, then the outline points used for
			// snapping.
			Poly3 poly = this.GetShapePoly();

			switch (this.shapeType)
			{
				case eShapeType.ellipse :
				{
					// For an ellipse only the four bounding-box corners are added, not the many
					// polygon points, which keeps the snap list short.
					BBox3 bbox = poly.GetBBox();

                    Vector3 min = bbox.min;
                    Vector3 max = bbox.max;

                    toggleOffsets.Add(0.5 * (min + max));

					int nFirstPoint = toggleOffsets.Add(new Vector3(min));
					int dummy = toggleOffsets.Add(new Vector3(max.x, min.y, 0));
					int dummy1 = toggleOffsets.Add(new Vector3(max));
					int dummy2 = toggleOffsets.Add(new Vector3(min.x, max.y, 0));
				}
					break;
				default :
				{
					BBox3 bbox = poly.GetBBox();

                    Vector3 min = bbox.min;
                    Vector3 max = bbox.max;

                    // For a rectangle this gives 5 offsets and for a double T 13: the centre plus
                    // every vertex.
                    toggleOffsets.Add(0.5 * (min + max));

					foreach (Vector3 point in poly.Points)
					{
						int dummy = toggleOffsets.Add(point);
					}
				}
					break;
			}
		}

		/// <summary>
		/// Creates the closed outline polygon of this shape, centered at the origin.
		/// </summary>
		/// <returns>The outline polygon.</returns>
		public Poly3 GetShapePoly()
		{
			// Builds the outline centred at the origin. The caller applies the element's
			// transformation afterwards.
			Poly3 poly = new Poly3();
			
			// Example: width 0.1 gives rx = 0.05. A width of 0 or less is raised to 0.0001.
			double rx = Math.Max(MIN_WIDTH, width * 0.5);
			double ry = Math.Max(MIN_HEIGHT, height * 0.5);

			switch (this.shapeType)
			{
				// An unknown shape type falls back to a rectangle.
				case eShapeType.rect :
				default :
				{
					int dummy1 = poly.Points.Add(new Vector3(-rx, -ry, 0.0));
					int dummy2 = poly.Points.Add(new Vector3(rx, -ry, 0.0));
					int dummy3 = poly.Points.Add(new Vector3(rx, ry, 0.0));
					int dummy4 = poly.Points.Add(new Vector3(-rx, ry, 0.0));
				}
				break;

				case eShapeType.doubleT:
				{
					double ftwall = this.webThickness;
					double ftflange = this.flangeThickness;

					// The 12 vertices run counter-clockwise, starting at the bottom-left corner:
					// along the bottom flange, up the right side of the web, around the top
					// flange, and down the left side of the web. If the flange thicknesses add up
					// to more than the height, or the web is wider than the width, the outline
					// crosses itself.
					int dummy1 = poly.Points.Add(new Vector3(-rx, -ry, 0.0));
					int dummy2 = poly.Points.Add(new Vector3(rx, -ry, 0.0));
					int dummy3 = poly.Points.Add(new Vector3(rx, -ry + ftflange, 0.0));
					int dummy4 = poly.Points.Add(new Vector3(0.5*ftwall, -ry + ftflange, 0.0));
					int dummy5 = poly.Points.Add(new Vector3(0.5*ftwall, ry - ftflange, 0.0));
					int dummy6 = poly.Points.Add(new Vector3(rx, ry - ftflange, 0.0));
					int dummy7 = poly.Points.Add(new Vector3(rx, ry, 0.0));
					int dummy8 = poly.Points.Add(new Vector3(-rx, ry, 0.0));
					int dummy9 = poly.Points.Add(new Vector3(-rx, ry - ftflange, 0.0));
					int dummy10 = poly.Points.Add(new Vector3(-0.5*ftwall, ry - ftflange, 0.0));
					int dummy11 = poly.Points.Add(new Vector3(-0.5*ftwall, -ry + ftflange, 0.0));
					int dummy12 = poly.Points.Add(new Vector3(-rx, -ry + ftflange, 0.0));
				}
					break;
				case eShapeType.ellipse :
				{
					// The ellipse has at least 8 points. More are added so that the gap between
					// each chord and the arc stays within err.
					int nSegments = 8;

					double a = Math.Abs(rx);
					double b = Math.Abs(ry);
					double m = Math.Max(a, b);
					double err = 0.001; // [m]
					double dFanglemax = 0.5 * Math.PI;
					// The sagitta of a circular arc of radius m over angle θ is 2·m·sin²(θ/4).
					// This is the deviation for a quarter circle, using the larger semi-axis as a
					// conservative radius. Example: m = 0.05 gives hmax ≈ 0.1·0.1464 ≈ 0.0146.
					double hmax = 2.0*m*Math.Pow(Math.Sin(dFanglemax/4.0), 2.0); // Durchbiegung für Segment mit dFanglemax
					double angle = 2.0*Math.PI/nSegments;

					// When m is about 0.0034 m or less, a quarter arc already stays within err,
					// and 8 segments are kept.
					if (err < hmax)
					{
						// Solving the sagitta formula for the angle gives the largest step that
						// keeps the deviation at err. Example: m = 0.05 gives 4·asin(√0.01) ≈
						// 0.4007 rad.
						double dAngleFirst = 4.0 * Math.Asin(Math.Sqrt(err / (2.0*m)));
						if (dAngleFirst < angle)
						{
							// The count is rounded up to a multiple of 4, so points fall exactly
							// on both axes. Example: 0.25·2π/0.4007 ≈ 3.92, which becomes
							// (int)4.92 = 4, then 16 segments of 0.3927 rad each.
							nSegments = ((int)(0.25 * 2.0*Math.PI/dAngleFirst + 1)) * 4;
							angle = 2.0*Math.PI/nSegments; 
						}
					}
								
					double startAngle = 0.0;

					for (int j = 0; j < nSegments; j++)
					{
						// Starting at angle 0 puts the first point at (a, 0).
						int dummy = poly.Points.Add(new Vector3(a * Math.Cos(startAngle), b * Math.Sin(startAngle), 0));

						startAngle += angle;
					}
				}
					break;
			}

			// Every shape returns a closed polygon. No closing point is repeated at the end.
			poly.Closed = true;
			return poly;
		}
		#endregion
	}

	#endregion

	#region " class HeatSourceElement "
	
	/// <summary>
	/// This class is used by the CAD engine to create a persistent heat source element. 
	/// <br></br><br></br> <b> Important</b> Your elements class should not contain references
	/// to any 2D or 3D driver functionalities. The underlying <see cref="CyCore.BaseObject"/> supports now the 
	/// technique of providing one persistence provider for many physical presentations like 2D and 3D. So it's 
	/// possible to add the same element instance to any 2D view or to the 3D view without instantiating 
	/// a new element for each view. To provide this feature you can realize the representations in separate classes.  
	/// </summary>
    [Serializable]
    [NotObfuscate]
    public class HeatSourceElement : SuperElementPoly
	{	
		private TextProperties txtProps = null;

		/// <summary>
		/// Target text height in model metres, independent of the view scale. See InsertLettering.
		/// </summary>
		private static double letteringHeight = 0.07; // [m] Höhe einer Ziffer

		#region " constructors and destructors "

		/// <summary>
		/// Initializes a new instance of the HeatSourceElement class for the
		/// given document and properties.
		/// </summary>
		/// <param name="doc">The document containing the instance of the new class.</param>
		/// <param name="viewSpecific">Indicates wother the element exists in a single view or in all views.</param>
		/// <param name="poly">The element's poly.</param>
		/// <param name="properties2D">The properties containing the element's design properties in 2D.</param>
		/// <param name="superProps">The properties containing the element's behaviour.</param>
		/// <param name="shapeProps">The properties containing the element's shape.</param>
		public HeatSourceElement(Document doc, bool viewSpecific,
			Brivelin.CyMath.Geo3D.Poly3	poly, 
			Filled2DProperties properties2D,
			SuperElementBaseProperties superProps,
			Shape2DProperties shapeProps) 
			: base (doc, viewSpecific, poly, properties2D, superProps)
		{
			// The priority is fixed at 15. The DrawingPriority override below keeps it that way.
			this.SuperProps.DrawingPriority = 15;

			// The shape properties are inserted at index 1 when there is more than one entry;
			// otherwise they are appended. The getters search by type, so position does not matter
			// to them.
			if(this.Properties.Count > 1)
			{
				// A clone is stored so the element never shares the caller's shape properties
				// object.
				this.Properties.Insert(1, shapeProps.Clone() as Shape2DProperties);
			}
			else
			{
				int dummy = this.Properties.Add(shapeProps.Clone() as Shape2DProperties);
			}
		}

		/// <summary>
		/// Initializes a new instance of the HeatSourceElement class for copy 
		/// operations. The new object will have the same field values like the given source object. 
		/// Only the unique object id's (guid's) won't be copied, but stay unset.  
		/// </summary>
		/// <param name="source">A reference to the source object the element should be copied from. </param>
		public HeatSourceElement(HeatSourceElement source) : base (source)
		{
            // This adds nothing after the base copy constructor, since CopyValuesTo has an empty
            // body.
            source.CopyValuesTo(this);
		}

		// Serialization-Constructor
		protected HeatSourceElement(SerializationInfo info, StreamingContext context ) 
			: base (info, context)
		{
		}
		#endregion
		#region "CopyValuesTo()"

		/// <summary>
		/// Copies the fields and properties of this object to the given destination object.
		/// </summary>
		/// <param name="des">A <see cref="Brivelin.CyCore.BaseObject"/> object used to return the results of the copy operation.</param>
		public void CopyValuesTo(HeatSourceElement des)
		{
		}
		#endregion

		#region " custom method to handle an occurred modification "

		/// <summary>
		/// This member is overriden by a derived class to receive notifications if an referenced object was deleted.
		/// </summary>
		/// <param name="eventArgs">Event data to receive information about the referenced object.</param>
		protected override void OnBaseObjectNotification(BaseObjectEventArgs eventArgs)
		{
			base.OnBaseObjectNotification (eventArgs);
		}
		#endregion

		#region " other "

		/// <summary>
		/// Reconstructs all reference in this element.
		/// </summary>
		public override void OnReconstructReferences() 
		{
            base.OnReconstructReferences();

            // The parent is looked up again after the base restores references. IsHole and the 2D
            // view rely on ParentObj.
            this.ParentObj = PsiDetailElement.Find(Foil);
		}
		#endregion
		
		#region " base reactions "

		/// <summary>
		/// Is called it indicates a change of this element. The
		/// implementation can now use the event parameters and element's properties to decide
		/// whether it is necessary to update dependent elements or global CAD data structures.
		/// Examples for possible actions are: <br></br><br></br>
		/// - Rebuilding global lists or structures<br></br>
		/// - Adjusting other elements<br></br>
		/// - Force  autoconnection<br></br>
		/// - Disposing internally held objects<br></br>
		/// - Recalculating all infos or properties<br></br>
		/// </summary>
		/// <param name="eventArgs">Contains all event parameters, e.g. what was changed, moved, ...?.</param>
		/// <remarks>
		/// <br>This member function will be called after the transformation was applied to the element positions.</br>
		/// <br>Typically this implementation explores  what changed and updates the dependent or cross 
		/// linked objects accordingly.</br>
		/// <br>Please be aware that you should only update related object and not your own!.</br>
		/// <br>E.g. this element is member of a list that has to be updated.</br>
		/// </remarks>

		public override void UpdateModified(BaseObjectEventArgs eventArgs)
		{
			base.UpdateModified(eventArgs);
		}

		/// <summary>
		/// Applies the specified translation to this CAD element. The position of the element and all belonging
		/// points need to be adjusted.
		/// </summary>
		/// <param name="translation">Specifies the translational offset to add to all points.</param>
		/// <param name="createUndoEntry">Specifies whether an undo entry is created.</param>
		public override void Move(Vector3 translation, bool createUndoEntry)
		{
			base.Move(translation, createUndoEntry);
		}

		/// <summary>
		/// Rotates this element by the given angle around the given axis which needs to intersect the center point.
		/// </summary>
		/// <param name="center">Specifies the center point of the rotation axis.</param>
		/// <param name="axis">Specifies the unit vector of the rotation axis.</param>
		/// <param name="angle">Specifies the rotation angle in radians.</param>
		/// <param name="createUndoEntry">Specifies whether an undo entry is created.</param>
		public override void Rotate(Vector3 center, Vector3 axis, double angle, bool createUndoEntry)
		{
			base.Rotate(center, axis, angle, createUndoEntry);
		}


		/// <summary>
		/// Applies a general transformation to this element. This e.g. includes scaling, skewing and mirroring of the element..
		/// </summary>
		/// <param name="matrix">Specifies the transformation matrix.</param>
		/// <param name="createUndoEntry">Specifies whether an undo entry is created.</param>
		public override void Transform(Matrix4 matrix, bool createUndoEntry)
		{
			base.Transform(matrix, createUndoEntry);
		}
		#endregion
		#region " public properties "

		/// <summary>
		/// Gets the heat source properties of this element.
		/// </summary>
		[AssignableProperty(typeof(ResourceHelper), "strHeatSourcePlural", AssignablePropertyType.All)]
		public HeatSourceProperties HeatSourceProps
		{
			get 
			{ 
				// Returns the first HeatSourceProperties in the list, or null when there is none.
				foreach (BaseProperties props in this.Properties)
				{
					if (props is HeatSourceProperties)
					{
						return props as HeatSourceProperties;
					}
				}

				return null;
			}
		}

		/// <summary>
		/// Gets the shape properties of this element.
		/// </summary>
		[AssignableProperty(typeof(ResourceHelper), "strSuperCrossProperties", AssignablePropertyType.All)]
		public Shape2DProperties Shape2DProps
		{
			get 
			{ 
				// Returns the first Shape2DProperties in the list, or null when there is none.
				foreach (BaseProperties props in this.Properties)
				{
					if (props is Shape2DProperties)
					{
						return props as Shape2DProperties;
					}
				}

				return null;
			}
		}

		/// <summary>
		/// Gets/Sets the 2D drawing priority
		/// </summary>
		/// <remarks>
		/// Sets 15 in the constructors, overrides it's value.
		/// </remarks>
		public override int DrawingPriority
		{
			// Always 15. Setting it writes 15 to the base, whatever value is given.
			get {return 15;}
			set
			{
				// Do not allow to change.
				base.DrawingPriority = 15;
			}
		}

		#endregion

		#region " 2D representation "
		/// <summary>
		/// Creates a two-dimensional representation for the given view manager to present
		/// this CAD element. <br>A 2D superelement should make use of it's <see cref="PsiDetailElement">parent object</see> and
		/// try to merge its styles.</br>
		/// </summary>
		/// <param name="viewMan">Specifies the two-dimensional view manager to insert the 
		/// representation under.</param>
		public override void Insert2DRep(ViewMan2D viewMan)
		{
			// An element that is not view specific is only drawn in the top view. Every other kind
			// of view gets nothing.
			if (!this.IsViewSpecific)
			{
				// Feste Wärmequelle 
				if (!(viewMan is ViewManTopView)) 
					return;
			}

			LineProperties lProps;
			FillProperties fProps;

			HeatSourceProperties heatSourceProps = this.HeatSourceProps;
			PsiDetailElement	 parent			= PsiDetailElement.Find(this.Foil);

			// Without heat source properties or a parent detail, or for a double polygon, the
			// element is drawn in fixed red and yellow, with no temperature colour and no label.
			if (this.IsDoublePoly || heatSourceProps == null || parent == null)
			{
				lProps = new LineProperties();
				fProps = new FillProperties();

				lProps.LineColor = Color.Red;
				fProps.FillColor = Color.Yellow;
				fProps.FillStyle = FillStyle.Solid;

				this.InsertRepresentation(viewMan, lProps, fProps);
			}
			else
			{
				// Styles defined in the parent
				if (this.BoundPolys.Count > 0)
				{
					// When the parent does not draw fill elements and bound polygons exist, only a
					// grey outline at least 0.1 wide is drawn through the parent's helper, and the
					// method ends there.
					if ( !parent.PsiProps.DrawFillElements )
					{
						lProps = new LineProperties();
						LineProperties lProps2 = new LineProperties((float)Math.Max(0.1f, lProps.Width), System.Drawing.Color.Gray);
			
						PsiDetailElement.Insert2DRepBoundaryCurve(this, this.BoundPolys, viewMan, lProps2);

						// Means the treatment is already done by it's parent
						return;
					}
				}
				

				lProps = new LineProperties();
				fProps = new FillProperties();

				// hinzugefügt aufgrund Skalierung der Wärmestromanzeige
				float intValueMin	 = (float)Math.Min(parent.PsiProps.FRsiTi, parent.PsiProps.FRsiTe);
				float intValueMax	 = (float)Math.Max(parent.PsiProps.FRsiTi, parent.PsiProps.FRsiTe);

				// A range under 0.1 would make the scale huge or divide by zero, so -5 to 20 is
				// used instead.
				if (Math.Abs(intValueMin - intValueMax) < 0.1)
				{
					intValueMin = -5;
					intValueMax = 20;
				}

				// Example: FRsiTi = 20 and FRsiTe = -5 give a range of 25 and a scale of 1000 / 25
				// = 40.
				float ranValue = intValueMax - intValueMin;

				float CurrentTemp = (float) heatSourceProps.Temperature;

				// Only the upper end is clamped. A temperature below the minimum is passed through
				// unchanged.
				if (CurrentTemp > intValueMax) CurrentTemp = intValueMax;

				// Skalierung des Temperaturwertes (in den Bereich 0-1000)
				float scale = 1000f / ranValue;

				// berechne die gewünschte Farbe
				Color color = DraraLio.Fem2DHeat.Plot.PlotManager.CalcColor(CurrentTemp, intValueMin, scale);
			
				lProps.LineColor = Color.Black;

				fProps.FillColor = color;
				fProps.FillStyle = FillStyle.Solid;

				// The label is inserted before the outline.
				if (parent.PsiProps.DrawHeatSourceLetterings)
				{
					this.InsertLettering(viewMan);
				}

				this.InsertRepresentation(viewMan, lProps, fProps);
			}
		}

		/// <summary>
		/// Creates lettering objects showing the heat source's number in the given view manager.
		/// </summary>
		/// <param name="viewMan">The view manager to insert the lettering into.</param>
		private void InsertLettering(ViewMan2D viewMan)
		{
			// No label is drawn when properties are missing, auto lettering is off, or UsedNumber
			// is negative. The default of -1 means no number has been assigned.
			HeatSourceProperties heatSourceProps = this.HeatSourceProps;

			if (heatSourceProps == null)
			{
				return;
			}

			if (!heatSourceProps.WithAutoLettering)
			{
				return;
			}

			Shape2DProperties crossProps = this.Shape2DProps as Shape2DProperties;

			if (crossProps == null)
			{
				return;
			}

			if (heatSourceProps.UsedNumber < 0)
			{
				return;
			}

			Vector3 center = this.poly.GetCenter();

			if (this.txtProps == null)
				this.txtProps = new TextProperties(typeof(HeatSourceElement), 0);

			// The label shows only the number, as plain digits.
			this.txtProps.Text		= string.Format("{0}", HeatSourceProps.UsedNumber);
			this.txtProps.Angle		= 0.0/180.0*Math.PI; 
			this.txtProps.TextData.HAlign	= Brivelin.CyGUI.Drawing.HAlignment.Center;
			this.txtProps.TextData.VAlign	= Brivelin.CyGUI.Drawing.VAlignment.Center;

			// Dividing by the view scale and multiplying back in ry keeps the box 0.035 m high in
			// model units at any scale. Example: scale 50 gives height 0.0014, and ry =
			// 0.5·0.0014·50 = 0.035.
			double height	= letteringHeight / viewMan.Scale; // Zeichenhöhe
			// The width estimate is half the height per character. Example: "12" at height 0.0014
			// gives 0.0014, and rx = 0.0014·0.7·50 = 0.049.
			double width	= height * 0.5 * this.txtProps.Text.Length; // Zeichenbreite

			Poly2 rect = new Poly2();

			double ry = 0.5 * height * viewMan.Scale;
			double rx = width * 0.7 * viewMan.Scale;
		
			int dummy0 = rect.Points.Add(new Vector2(-rx, -ry));
			int dummy1 = rect.Points.Add(new Vector2(rx, -ry));
			int dummy2 = rect.Points.Add(new Vector2(rx, ry));
			int dummy3 = rect.Points.Add(new Vector2(-rx, ry));
			rect.Closed = true;

			// The label is lifted above the top edge of the shape, plus a small gap of 0.1·ry.
			// This uses the shape height, not the bounds of the transformed polygon.
			center.y += 0.5 * crossProps.Height + 0.1 * ry;

			// The box centre sits 1.2·ry above the text anchor point.
			rect.Translate(center.x, center.y + ry * 1.2);
		
			LineProperties lProps = new LineProperties();
			FillProperties fProps = new FillProperties();

			lProps.LineColor = Color.Black;

			fProps.FillColor = Color.LightYellow;
			fProps.FillStyle = FillStyle.Solid;

			viewMan.InsertPoly2(this, 
				rect, 
				lProps, 
				fProps, 
				V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.SnapToPoint);

			// The text gets its own copy, so later changes to txtProps do not change text that is
			// already inserted.
			TextProperties p = new TextProperties(this.txtProps);

			viewMan.InsertText(	this,
				center,
				p,
				height,
				width,
				V2DObjectBehaviorFlags.FullControl);
		}
	
		/// <summary>
		/// Inserts the specific V2D object into the given ViewMan.
		/// </summary>
		/// <param name="viewMan">The <see cref="Brivelin.CyCore.ViewMan2D"/> the current 
		/// element is inserted.</param>
		/// <param name="lProps">The line properties.</param>
		/// <param name="fProps">The fill properties.</param>
		private void InsertRepresentation(ViewMan2D viewMan, LineProperties lProps, FillProperties fProps)
		{
			// A section view takes the 3D polygon directly, without clipping. Any other view gets
			// a V2DHeatSource, which carries the shape, heat source and fill properties.
			ViewManSection section = viewMan as ViewManSection;

			if (section != null)
			{
				section.InsertPoly3NoClip(
					this,
					this.poly,
					lProps, 
					fProps, 
					V2DObjectBehaviorFlags.SnapToPoint | V2DObjectBehaviorFlags.FullControl);
			}
			else
			{
				try
				{
					V2DHeatSource v2dPoly = new V2DHeatSource(
                        new Poly2Ex(new Poly2(this.poly)),
						fProps, 
						lProps, 
						V2DObjectBehaviorFlags.SnapToPoint | V2DObjectBehaviorFlags.FullControl,
						this.DrawingPriority);
						
					// Set other properties
					v2dPoly.Shape2DProps   = this.Shape2DProps as Shape2DProperties;
					v2dPoly.HeatSourceProps= this.HeatSourceProps;
					v2dPoly.Fill2Dprops    = this.Props2D;

					// Any exception while building or inserting the object is logged, and the
					// element is then simply not shown in that view.
					viewMan.InsertV2DObject(this, v2dPoly);
				}
				catch (Exception e)
				{
					Logging.Log(this, e.StackTrace, LoggingType.Debug);
				}
			}
		}
		#endregion

		#region " 3D representation "
		/// <summary>
		/// Creates a three-dimensional representation for the given view manager to present
		/// this CAD element
		/// </summary>
		/// <param name="viewMan">Specifies the three-dimensional view manager to insert the 
		/// representation under.</param>
		public override void Insert3DRep(ViewMan3D viewMan)
		{
		}
		#endregion
		#region " clone methods "
		/// <summary>
		/// Creates a deep copy of this object.
		/// </summary>
		/// <returns>Returns a reference to the newly created copy.</returns>
		public override object Clone()
		{
			// Init with new guid
			return new HeatSourceElement(this) {objectGuid = Guid.NewGuid()};
		}
		
		/// <summary>
		/// Creates a deep copy of this object without a new unique identifier..
		/// </summary>
		/// <returns>Returns a reference to the newly created copy.</returns>
		public override object CloneUndo()
		{
			// Use the copy constructor to create a deep copy
			return new HeatSourceElement(this);
		}
		#endregion

        #region "appliedata"
        /// <summary>
        /// Called after the data in the data dialog was applied.
        /// </summary>
        /// <param name="eventArgs">The event arguments.</param>
        protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
        {
            // The outline is rebuilt from the shape at the origin, then moved into place by the
            // element's transformation. Reversing these two steps would put the shape at the
            // origin.
            try
            {
                this.poly = Shape2DProps.GetShapePoly();
                this.poly.Transform(this.transformation.Matrix);
            }
            catch {}

            // The base runs after the polygon is updated, even if rebuilding the polygon failed.
            base.OnAppliedData(eventArgs);
        }

        #endregion

        #region " GetTypeName() "
		/// <summary>
		/// Gets the name of this type (plural or singular, with or without accelerators).
		/// </summary>
		/// <param name="nameCase">Specifies if the name should reflect a plural, singular 
		/// or special form.</param>
		/// <returns>Plural or singular name.</returns>
		public override string GetTypeName(TypeNameCase nameCase)
		{
			switch(nameCase)
			{
				case TypeNameCase.Plural:
				{
					return ResourceHelper.GetString(A.TF.L(18961));
				}

				case TypeNameCase.Singular:
				{
					return ResourceHelper.GetString(A.TF.L(5977));
				}

				case TypeNameCase.Remove:
				{
					return ResourceHelper.GetString(A.TF.L(18918));
				}

				default:
				{
					// Call base method to report the error.
					return base.GetTypeName(nameCase);
				}
			}
		}
		#endregion

		#region " AddToggleOffsets(toggleOffsets) "

		/// <summary>
		/// Insert all toggle (snap) offsets of this element into the given toggleOffsets  collection.
		/// </summary>
		/// <param name="toggleOffsets">The collection to place the offsets in it.</param>
		/// <param name="modification">The kind of modification.</param>
		/// <returns>Returns <c>true</c> if the offsets have been added, otherwise <c>false</c>.</returns>
		public bool AddToggleOffsets(Vector3List toggleOffsets, Modifications modification)
		{
			try
			{
				// Throws when Shape2DProps is null, and that is reported here as false.
				this.Shape2DProps.AddToggleOffsets(toggleOffsets);
			}
			catch
			{
				return false;
			}

			return true;
		}
		#endregion

		#region " ISerializable Members "
		/// <summary>
		/// Populates a SerializationInfo with the data needed to serialize the target object.
		/// </summary>
		/// <param name="info">The SerializationInfo to populate with data.</param>
		/// <param name="context">The destination for this serialization.</param>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
		}
		#endregion

		#region " IsHole "

		/// <summary>
		/// Returns a value that indicates whether this object describes a hole or not.
		/// A heat source is only treated as a hole for the fValue calculation type.
		/// </summary>
		/// <returns>Returns <c>true</c> if the object describes a hole. Otherwise, <c>false</c>.</returns>
		public override bool IsHole()
		{
			try
			{
                // Because HeatSourceProperties.IsHole always returns true, the element counts as a
                // hole exactly when the parent's calculation type is fValue.
                bool hole = this.SuperProps.IsHole;

                if (hole)
                {
                    if (this.ParentObj.PsiProps.CalcType != ePsiThermTypeOfCalculation.fValue)
                    {
                        hole = false;
                    }
                }

				return hole;
			}
			catch
			{
				// A missing parent makes the element count as not a hole.
				return false;
			}
		}
		#endregion
    }
	#endregion

	#region " class HeatSourceProperties "

	/// <summary>
	/// This class is derived from <see cref="SuperElementBaseProperties"/> and contains the properties 
	/// for a heat source element. The class is derived from ICloneable because it contains a deep Clone method.
	/// It is derived from ISerializable because it uses a custom serialization. The class
	/// is derived from <see cref="Brivelin.CyGUI.Base.ICyDialogPageProvider"/> to create dialog pages containing controls to 
	/// allow the user to change the properties.
	/// The class is derived from <see cref="Brivelin.CyGUI.Base.ICyDialogDefaultsProvider"/> to save and load user defined
	/// default settings.
	/// </summary>
	[Serializable]
	public class HeatSourceProperties : SuperElementBaseProperties, ICloneable, ISerializable, ICyDialogPageProvider, ICyDialogDefaultsProvider
	{
		#region " private fields "

		// Temperatur der Wärmequelle
		private double	temperature	= 40.0;
		private string	name		= A.TF.L(67645);
		/// <summary>
		/// -1 means no number has been assigned, and no label is drawn.
		/// </summary>
		private int		usedNumber	= -1;
		private bool	withAutoLettering = true;

		#endregion

		#region " constructors "

		/// <summary>
		/// Creates a new instance of the HeatSourceProperties class from the given parameters.
		/// </summary>
		/// <param name="baseObjectType">The type of the underlying base object the properties are for.</param>
		/// <param name="subType">The sub type the underlying base object has.</param>
		public HeatSourceProperties(Type baseObjectType, int subType) 
			: base(baseObjectType, subType){ ; }

		/// <summary>
		/// Creates a new instance of the HeatSourceProperties class from the given parameters.
		/// </summary>
		/// <param name="source">The HeatSourceProperties object to be used as source when copying the values into the newly created instance's fields.</param>
		public HeatSourceProperties(HeatSourceProperties source) 
			: base(source)
		{
			// Implicit copy from source BaseProperties object to this object
			source.CopyValues(this);
		}
		#endregion

		#region " ISerializable Members for serialization "

		/// <summary>
		/// Initializes a new instance of the HeatSourceProperties class.
		/// This constructor is for serialization purpose only. 
		/// </summary>
		/// <param name="info">The SerializationInfo from which the properties are deserilized.</param>
		/// <param name="context">The StreamingContext that containes the context for deserialization.</param>
		protected HeatSourceProperties(SerializationInfo info, StreamingContext context) : base(info, context)
		{
			// These two keys are required. The two below are read in try blocks so documents saved
			// without them still load.
			this.temperature = (double)info.GetValue("ElementTemperature", typeof(double)); 
			this.name = (string)info.GetValue("Name", typeof(string));
			try
			{
				this.usedNumber = (int)info.GetValue("usedNumber", typeof(int));
			}
			catch
			{
				// Streams without this key get no number, and therefore no label.
				this.usedNumber = -1;
			}

			try
			{
				// If the key is missing, the field initializer value true is kept.
				this.withAutoLettering = (bool)info.GetValue("withAutoLettering", typeof(bool));
			}
			catch
			{
			}
		}
		#endregion 



		#region " properties "

		/// <summary>
		/// Gets or sets the temperature of the heat source.
		/// </summary>
		public double Temperature
		{
			get { return temperature; }
			set { temperature = value; }
		}

		/// <summary>
		/// Gets/Sets the Name
		/// </summary>
		public string Name
		{
			get { return name; }
			set { this.name = value; }
		}


		/// <summary>
		/// Gets/Sets the used number
		/// </summary>
		public int UsedNumber
		{
			get { return usedNumber; }
			set { usedNumber = value; }
		}


		/// <summary>
		/// Gets/Sets whether the number lettering is drawn automatically
		/// </summary>
		public bool WithAutoLettering
		{
			get { return withAutoLettering; }
			set { this.withAutoLettering = value; }
		}


        /// <summary>
        /// Gets/Sets wether the element is a hole or not. Defaults to true for heat sources.
        /// </summary>
        public override bool IsHole
        {
            get
            {
                // Always true. Setting it forces the base value to true as well.
                return true;
            }
            set
            {
                // ignore
                base.IsHole = true;
            }
        }

		#endregion

		#region " internal methodes "

		/// <summary>
		/// Copies the private fields and public properties of this object to a given destination object.
		/// </summary>
		/// <param name="destination">Specifies the destination object the properties and fields are copied to.</param>
		private void CopyValues(HeatSourceProperties destination)
		{
			destination.temperature	= this.temperature;
			destination.name		= name;
			destination.usedNumber	= usedNumber;
			destination.withAutoLettering = withAutoLettering;
		}
		#endregion

		#region " ISerializable Members "

		/// <summary>
		/// Populates a SerializationInfo with the data needed to serialize the target object.
		/// </summary>
		/// <param name="info">The SerializationInfo to populate with data.</param>
		/// <param name="context">The destination for this serialization.</param>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);

			info.AddValue("ElementTemperature", temperature);
			info.AddValue("Name", name);
			info.AddValue("usedNumber", usedNumber);
			info.AddValue("withAutoLettering", withAutoLettering);
		}
		#endregion
		#region " ICloneable Members "

		/// <summary>
		/// Creates a deep copy of this object.
		/// </summary>
		/// <returns>Returns a reference to the newly created copy.</returns>
		public override object Clone()
		{
			// Use the copy constructor to create a deep copy
			return new HeatSourceProperties(this);
		}
		#endregion

		#region " ICyDialogData implementation "
		/// <summary>
		/// Copies the values of the members of this instance onto the provided hull.
		/// </summary>
		/// <param name="destination">The object to be the destination of the copy operation.</param>
		/// <exception cref="BaseArgumentNullException">Is thrown if the given destination dialog data object is null.</exception>
		/// <exception cref="BaseArgumentException">Is thrown if the given destination dialog data object is not of type <see cref="HeatSourceProperties"/>.</exception>
		public override void CopyValuesTo(CyDialogData destination)
		{
			if (destination == null)
			{
				throw new BaseArgumentNullException(A.TF.L(26066));
			}
			
			// Copying onto itself is a no-op.
			if (destination == this)
			{
				return;
			}

			HeatSourceProperties ObjProps = destination as HeatSourceProperties;

			if (ObjProps == null)
			{
				throw new BaseArgumentException(A.TF.L(67505), A.TF.L(26066));
			}

			base.CopyValuesTo(destination);
			
			CopyValues(ObjProps);
		}
		#endregion

		#region " ICyReconstructReferences implementation "

		/// <summary>
		/// In this method you can reconstruct non serializable or non serialized references
		/// which is needed for instance after doing a copy/paste operation within the same view. 
		/// This method is used to avoid we write a specific paste method.<br></br> 
		/// Together with the OnDeconstructReferences method it would allow
		/// to implement an undo mechanism for delete, copy/paste or cut/paste operations. <br></br>
		/// </summary>
		public override void OnReconstructReferences()
		{
			try
			{
				base.OnReconstructReferences ();
			}
			catch (Exception e)
			{
				Logging.Log (this, e.StackTrace, LoggingType.Error);
			}
		}

		#endregion		

		#region " ICyDialogDefaultsProvider implementation "
		/// <summary>
		/// Reads the user defined defaults from the given configuration category and applies them to the data.
		/// </summary>
		/// <param name="eventArgs">The event data holding the configuration category to read the data from.</param>
		/// <returns>Returns <c>true</c> if the data has been successfully updated otherwise <c>false</c>.</returns>
		public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			try
			{
				bool bReadOK = false;

				CyConfigCategory category = eventArgs.ConfigCategory;

				if(category != null)
				{
					CyConfigOption coption;

					// Only temperature, name and lettering flag are defaults. The number is never
					// read from or written to the defaults, since each element gets its own.
					coption = category.Options[A.TF.L(29247), false];
					if(coption != null)
					{
						if(coption.Value != null)
							this.temperature = (double)coption.Value;
					}
					coption = category.Options[A.TF.L(26760), false];
					if(coption != null)
					{
						// A value that is not a string sets Name to null.
						if(coption.Value != null)
							this.Name = coption.Value as string;
					}
					coption = category.Options[A.TF.L(67610), false];
					if(coption != null)
					{
						if(coption.Value != null)
							this.withAutoLettering = (bool)coption.Value;
					}

					bReadOK = true;
				}

				if(this.Materials.Count == 0)
				{
					this.CreateDefaultMaterials();
				}

				return bReadOK;
			}
			catch(Exception e)
			{
				Logging.Log(this, e.StackTrace, LoggingType.Error);
				return false;
			}
		}

		/// <summary>
		/// Writes the user defaults to the given configuration category.
		/// </summary>
		/// <param name="eventArgs">The event data holding the configuration category to write the data to.</param>
		/// <returns>Returns <c>true</c> if the defaults has been successfully saved otherwise <c>false</c>.</returns>
		public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			try
			{
				CyConfigCategory category = eventArgs.ConfigCategory;

				if(category != null)
				{
					CyConfigOption coption;

					// Passing true creates missing options. An option is only overwritten when its
					// current value is non-null.
					coption = category.Options[A.TF.L(29247), true];
					if(coption != null)
					{
						if(coption.Value != null)
							coption.Value = this.Temperature;
					}
					coption = category.Options[A.TF.L(26760), true];
					if(coption != null)
					{
						if(coption.Value != null)
							coption.Value = this.Name;
					}
					coption = category.Options[A.TF.L(67610), true];
					if(coption != null)
					{
						if(coption.Value != null)
							coption.Value = this.WithAutoLettering;
					}

					return true;
				}

				return false;
			}
			catch(Exception e)
			{
				Logging.Log(this, e.StackTrace, LoggingType.Error);
				return false;
			}
		}
		#endregion
	}

	#endregion
}
