using System;
using System.Runtime.Serialization;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Collections;
using Brivelin.PrilaZo.Serialization;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Collections;
using Brivelin.CySolid.Collections;
using Brivelin.MeltaBex;
using Brivelin.CyCore;
using Brivelin.CyCore.Serialization;
using Brivelin.CyCore.Collections;
using System.Drawing.Drawing2D;

namespace Brivelin.CyAEC.Elements.OpeningConstruction
{
	/// <summary>
	/// Represents a casement in a opening construction
	/// </summary>
	[Serializable()]
	public abstract class Casement : FrameBase, ICopyable<Casement>
	{
		#region Fields

		/// <summary>
		/// The name of the casement
		/// </summary>
		protected string name;

		/// <summary>
		/// Describes the nature of this casement
		/// </summary>
		protected CasementFlags flags;

		/// <summary>
		/// Describes the type of this casement
		/// </summary>
		protected CasementType type;

		/// <summary>
		/// Describes the hinge/pivot placement
		/// </summary>
		protected HingePlacement hinge;

		/// <summary>
		/// The overlapping in grid cells outside the raster element
		/// </summary>
		protected double overlap;

		/// <summary>
		/// The node (left/bottom) that defines the real shape/geometry
		/// </summary>
		protected readonly RasterNode nodeLeftBottom;

		/// <summary>
		/// The node (right/top) that defines the real shape/geometry
		/// </summary>
		protected readonly RasterNode nodeRightTop;

		/// <summary>
		/// The left/bottom node of a double side raster element (i.e. supports different casements for inside and outside)
		/// </summary>
		protected RasterNode nodeLeftOutside;

		/// <summary>
		/// The right/top node of a double side raster element (i.e. supports different casements for inside and outside)
		/// </summary>
		protected RasterNode nodeRightOutside;

		/// <summary>
		/// This can be used to set up a different filling in the casement (e.g. to change the glazing)
		/// </summary>
		protected Filling filling;

		/// <summary>
		/// a collection of fittings
		/// </summary>
		protected readonly BaseList<FittingBase> fittings;

		/// <summary>
		/// The minimum length of a clipped frame extension edge
		/// </summary>
		private const double MinEdgeLength = 0.01;

		/// <summary>
		/// Half the size of the symbol cross
		/// </summary>
		private const double CrossSize = 0.06;

		/// <summary>
		/// The length of the symbol arrow
		/// </summary>
		private const double ArrowLength = 0.24;

		/// <summary>
		/// The length of the symbol arrow tip
		/// </summary>
		private const double ArrowTipLength = 0.06;
		#endregion

		#region Abstract methods

		/// <summary>
		/// Gets the name of this type of casement, e.g. to support translation
		/// </summary>
		/// <returns>The name of the casement</returns>
		public abstract string GetTypeName();
		#endregion

		protected internal abstract void ComputeShape();

		#region Construction

		/// <summary>
		/// Initializes a new casement within the given opening construction
		/// </summary>
		/// <param name="parentConstruction">The non-empty parent opening construction</param>
		public Casement(Construction parentConstruction) : this(parentConstruction, null, null)
		{
		}

		/// <summary>
		/// Initializes a new casement within the given opening construction
		/// and in respect to the defined nodes
		/// </summary>
		/// <param name="parentConstruction">The non-empty parent opening construction</param>
		/// <param name="leftBottom">The left/bottom node (node to supersede)</param>
		/// <param name="rightTop">The right/top node (node to supersede)</param>
		public Casement(Construction parentConstruction, RasterNode leftBottom, RasterNode rightTop)
			: base(parentConstruction, parentConstruction.DefaultCasementProfile)
		{
			this.name = "";
			this.flags = CasementFlags.CreateFrame;
			this.type = CasementType.TurnTilt;
			this.hinge = HingePlacement.Left;
			this.overlap = 0.0;

			if (leftBottom != null)
			{
				// Copies are stored so moving the caller's nodes later does not move this
				// casement.
				this.nodeLeftBottom = new RasterNode(leftBottom);
			}
			else
			{
				// Without nodes the casement covers the single cell from (0,0) to (1,1).
				this.nodeLeftBottom = new RasterNode(parentConstruction.Raster, 0, 0);
			}
			if (rightTop != null)
			{
				this.nodeRightTop = new RasterNode(rightTop);
			}
			else
			{
				this.nodeRightTop = new RasterNode(parentConstruction.Raster, 1, 1);
			}

			// Null outside nodes mean the casement uses only its main nodes.
			this.nodeLeftOutside = null;
			this.nodeRightOutside = null;


			this.filling = new FillingSolid(this);
			this.fittings = new BaseList<FittingBase>();
		}

		/// <summary>
		/// Initializes a new casement as a copy of an existing one (cloning)
		/// </summary>
		/// <param name="source">The non-empty casement to copy</param>
		public Casement(Casement source)
			: base(source)
		{
			if (source == null)
			{
				throw new BaseArgumentNullException("source");
			}
			this.name = source.name;
			this.flags = source.flags;
			this.type = source.type;
			this.hinge = source.hinge;
			this.overlap = source.overlap;

			this.nodeLeftBottom = new RasterNode(source.nodeLeftBottom);
			this.nodeRightTop = new RasterNode(source.nodeRightTop);
			if (source.nodeLeftOutside != null)
			{
				this.nodeLeftOutside = new RasterNode(source.nodeLeftOutside);
			}
			else
			{
				this.nodeLeftOutside = null;
			}
			if (source.nodeRightOutside != null)
			{
				this.nodeRightOutside = new RasterNode(source.nodeRightOutside);
			}
			else
			{
				this.nodeRightOutside = null;
			}
			// The source filling is cloned; a missing filling stays missing.
			this.filling = (source.filling != null) ? (Filling)source.filling.Clone() : null;
			this.fittings = (BaseList<FittingBase>)source.fittings.Copy();
		}

		/// <summary>
		/// Initializes the class when de-serializing
		/// </summary>
		/// <param name="info">The current serialization info</param>
		/// <param name="context">The current streaming context</param>
		protected Casement(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			this.name = info.GetString("Name");
			this.flags = (CasementFlags)info.GetValue("Flags", typeof(CasementFlags));
			this.type = (CasementType)info.GetValue("Type", typeof(CasementType));
			this.hinge = (HingePlacement)info.GetValue("Hinge", typeof(HingePlacement));
			this.overlap = info.GetDouble("Overlap");

			this.nodeLeftBottom = (RasterNode)info.GetValue("NodeLeftBottom", typeof(RasterNode));
			this.nodeRightTop = (RasterNode)info.GetValue("NodeRightTop", typeof(RasterNode));
			this.nodeLeftOutside = (RasterNode)info.GetValue("NodeLeftOutside", typeof(RasterNode));
			this.nodeRightOutside = (RasterNode)info.GetValue("NodeRightOutside", typeof(RasterNode));

			this.filling = (Filling)info.GetValue("Filling", typeof(Filling));

			this.fittings = null;
			try
			{
				// Fittings are read only when either the document or the construction file version
				// check passes; on other files the key is not read.
				if ((DocumentLoader.CheckFileVersion(context, 0, 6)) ||
					(ConstructionLoader.CheckFileVersion(context, 0, 2)))
				{
					this.fittings = (BaseList<FittingBase>)info.GetValue("Fittings", typeof(BaseList<FittingBase>));
				}
			}
			catch (Exception ex)
			{
				// A failure here is logged and not rethrown, so the rest of the casement still
				// loads with an empty fittings list.
				Logging.Log(this, "Error de-serializing fittings", ex, LoggingType.Error);
			}
			// The readonly list is never left null, since later copying and reference
			// reconstruction iterate it.
			if (this.fittings == null)
			{
				this.fittings = new BaseList<FittingBase>();
			}
		}
		#endregion

		#region ICopyable implementation

		/// <summary>
		/// Clones the values from this one to the given destination
		/// </summary>
		/// <param name="destination">The non-empty destination</param>
		public void CopyValuesTo(Casement destination)
		{
			if (destination == null)
			{
				throw new BaseArgumentNullException("destination");
			}
			// Copying onto itself is a no-op.
			if (destination == this)
			{
				return;
			}
			destination.CopyValuesFrom(this);
		}

		/// <summary>
		/// Clones the values from the given source to this one
		/// </summary>
		/// <param name="source">The non-empty source</param>
		public virtual void CopyValuesFrom(Casement source)
		{
			if (source == null)
			{
				throw new BaseArgumentNullException("source");
			}
			if (source == this)
			{
				return;
			}
			base.CopyValuesFrom(source);
			this.name = source.name;
			this.flags = source.flags;
			this.type = source.type;
			this.hinge = source.hinge;
			this.overlap = source.overlap;

			// The main nodes are readonly, so their values are copied into the existing instances.
			this.nodeLeftBottom.CopyValuesFrom(source.nodeLeftBottom);
			this.nodeRightTop.CopyValuesFrom(source.nodeRightTop);
			// Outside nodes follow the source: reused when both exist, created when only the
			// source has one, dropped when the source has none.
			if (source.nodeLeftOutside != null)
			{
				if (this.nodeLeftOutside != null)
				{
					this.nodeLeftOutside.CopyValuesFrom(source.nodeLeftOutside);
				}
				else
				{
					this.nodeLeftOutside = new RasterNode(source.nodeLeftOutside);
				}
			}
			else
			{
				this.nodeLeftOutside = null;
			}
			if (source.nodeRightOutside != null)
			{
				if (this.nodeRightOutside != null)
				{
					this.nodeRightOutside.CopyValuesFrom(source.nodeRightOutside);
				}
				else
				{
					this.nodeRightOutside = new RasterNode(source.nodeRightOutside);
				}
			}
			else
			{
				this.nodeRightOutside = null;
			}
			if (source.filling == null)
			{
				this.filling = null;
			}
			else if (this.filling != null)
			{
				this.filling.CopyValuesFrom(source.filling);
			}
			else
			{
				this.filling = (Filling)source.filling.Clone();
			}
			this.fittings.CopyValuesFrom(source.fittings);
		}
		#endregion

		#region De-Serialization

		/// <summary>
		/// populates the serialization info with our data
		/// </summary>
		/// <param name="info">The non-empty serialization info</param>
		/// <param name="context">The current context</param>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);

			info.AddValue("Name", this.name);
			info.AddValue("Flags", this.flags);
			info.AddValue("Type", this.type);
			info.AddValue("Hinge", this.hinge);
			info.AddValue("Overlap", this.overlap);

			info.AddValue("NodeLeftBottom", this.nodeLeftBottom);
			info.AddValue("NodeRightTop", this.nodeRightTop);
			info.AddValue("NodeLeftOutside", this.nodeLeftOutside);
			info.AddValue("NodeRightOutside", this.nodeRightOutside);

			info.AddValue("Filling", this.filling);
			info.AddValue("Fittings", this.fittings);
		}
		#endregion

		#region Properties
		/// <summary>
		/// Gets or sets the name of this casement
		/// </summary>
		public string Name
		{
			get
			{
				return this.name;
			}
			set
			{
				this.name = value;
			}
		}

		/// <summary>
		/// Gets or sets whether this casement creates a frame around
		/// </summary>
		public bool CreateFrame
		{
			get
			{
				return FlagSet.AllFlagsSet(this.flags, CasementFlags.CreateFrame);
			}
			set
			{
				// The flags are round-tripped through int because the flag helpers work on int
				// values.
				int test = (int)this.flags;
				if (value == true)
				{
					FlagSet.SetFlag(ref test, (int)CasementFlags.CreateFrame);
				}
				else
				{
					FlagSet.RemoveFlag(ref test, (int)CasementFlags.CreateFrame);
				}
				this.flags = (CasementFlags)test;
			}
		}

		/// <summary>
		/// Gets or sets that this casement starts first (i.e. opens first)
		/// </summary>
		public bool OpensFirst
		{
			get
			{
				return FlagSet.AllFlagsSet(this.flags, CasementFlags.OpensFirst);
			}
			set
			{
				int test = (int)this.flags;
				if (value == true)
				{
					FlagSet.SetFlag(ref test, (int)CasementFlags.OpensFirst);
				}
				else
				{
					FlagSet.RemoveFlag(ref test, (int)CasementFlags.OpensFirst);
				}
				this.flags = (CasementFlags)test;
			}
		}

		/// <summary>
		/// Gets or sets whether this casement opens to the outside, or to the inside
		/// </summary>
		public bool OpensOutside
		{
			get
			{
				return FlagSet.AllFlagsSet(this.flags, CasementFlags.OpensOutside);
			}
			set
			{
				int test = (int)this.flags;
				if (value == true)
				{
					FlagSet.SetFlag(ref test, (int)CasementFlags.OpensOutside);
				}
				else
				{
					FlagSet.RemoveFlag(ref test, (int)CasementFlags.OpensOutside);
				}
				this.flags = (CasementFlags)test;
			}
		}

		/// <summary>
		/// Gets or sets whether this is a door
		/// </summary>
		public bool IsDoor
		{
			get
			{
				return FlagSet.AllFlagsSet(this.flags, CasementFlags.Door);
			}
			set
			{
				int test = (int)this.flags;
				if (value == true)
				{
					FlagSet.SetFlag(ref test, (int)CasementFlags.Door);
				}
				else
				{
					FlagSet.RemoveFlag(ref test, (int)CasementFlags.Door);
				}
				this.flags = (CasementFlags)test;
			}
		}

		/// <summary>
		/// Gets or sets the workings of this casement
		/// </summary>
		public CasementType Type
		{
			get
			{
				return this.type;
			}
			set
			{
				this.type = value;
			}
		}

		/// <summary>
		/// Gets or sets the hinge/pivot placement
		/// </summary>
		public HingePlacement Hinge
		{
			get
			{
				return this.hinge;
			}
			set
			{
				this.hinge = value;
			}
		}

		/// <summary>
		/// Gets or sets the overlapping
		/// </summary>
		public double Overlap
		{
			get
			{
				return this.overlap;
			}
			set
			{
				this.overlap = value;
			}
		}

		/// <summary>
		/// Gets the left/bottom node (node to be superseded)
		/// </summary>
		public RasterNode NodeLeftBottom
		{
			get
			{
				return this.nodeLeftBottom;
			}
		}

		/// <summary>
		/// Gets the right/top node (node to be superseded)
		/// </summary>
		public RasterNode NodeRightTop
		{
			get
			{
				return this.nodeRightTop;
			}
		}

		/// <summary>
		/// Gets or sets the left/bottom node for a double side raster element,
		/// which will be used for this casement
		/// </summary>
		public RasterNode NodeLeftOutside
		{
			get
			{
				return this.nodeLeftOutside;
			}
			set
			{
				this.nodeLeftOutside = value;
			}
		}

		/// <summary>
		/// Gets or sets the right/top node for a double side raster element,
		/// which will be used for this casement
		/// </summary>
		public RasterNode NodeRightOutside
		{
			get
			{
				return this.nodeRightOutside;
			}
			set
			{
				this.nodeRightOutside = value;
			}
		}

		/// <summary>
		/// Gets whether this raster element is a single cell element
		/// </summary>
		public bool SingleCellCasement
		{
			get
			{
				// A single cell casement spans exactly one step in both directions, e.g. nodes
				// (2,3) and (3,4); (2,3) to (4,4) is not.
				if (this.nodeRightTop.NodeX - this.nodeLeftBottom.NodeX != 1)
				{
					return false;
				}
				if (this.nodeRightTop.NodeY - this.nodeLeftBottom.NodeY != 1)
				{
					return false;
				}
				return true;
			}
		}

		/// <summary>
		/// Gets or sets the filling
		/// </summary>
		public Filling Filling
		{
			get
			{
				return this.filling;
			}
			set
			{
				this.filling = value;
			}
		}

		/// <summary>
		/// Gets the different fittings
		/// </summary>
		public BaseList<FittingBase> Fittings
		{
			get
			{
				return this.fittings;
			}
		}
		#endregion

		#region Operations

		/// <summary>
		/// Creates the solid(s) in case of a 3D casement
		/// </summary>
		/// <param name="solids">The non-empty solids collection</param>
		public override void CreateSolids(SolidCollList solids)
		{
			// Frame solids depend on the frame flag, while the filling is built independently of
			// it.
			if (this.CreateFrame == true)
			{
				base.CreateSolids(solids);
			}
			if (this.filling != null)
			{
				filling.CreateSolids(solids);
			}
		}

		/// <summary>
		/// Gets a description to be used in info boxes etc.
		/// </summary>
		/// <returns>The description</returns>
		public string GetTypeDescription()
		{
			string type;
			// Any value without its own case, including Fixed, gets the Fixed text.
			switch (this.type)
			{
				case CasementType.Fixed:
				default:
					type = ResourceHelper.GetString("Elements/OpeningConstruction/CasementType/Fixed");
					break;
				case CasementType.Turn:
					type = ResourceHelper.GetString("Elements/OpeningConstruction/CasementType/Turn");
					break;
				case CasementType.Hopper:
					type = ResourceHelper.GetString("Elements/OpeningConstruction/CasementType/Hopper");
					break;
				case CasementType.Awning:
					type = ResourceHelper.GetString("Elements/OpeningConstruction/CasementType/Awning");
					break;
				case CasementType.TurnTilt:
					type = ResourceHelper.GetString("Elements/OpeningConstruction/CasementType/TurnTilt");
					break;
				case CasementType.LiftTurn:
					type = ResourceHelper.GetString("Elements/OpeningConstruction/CasementType/LiftTurn");
					break;
				case CasementType.HoriPivot:
					type = ResourceHelper.GetString("Elements/OpeningConstruction/CasementType/HoriPivot");
					break;
				case CasementType.VertPivot:
					type = ResourceHelper.GetString("Elements/OpeningConstruction/CasementType/VertPivot");
					break;
				case CasementType.Slide:
					type = ResourceHelper.GetString("Elements/OpeningConstruction/CasementType/Slide");
					break;
				case CasementType.LiftSlide:
					type = ResourceHelper.GetString("Elements/OpeningConstruction/CasementType/LiftSlide");
					break;
				case CasementType.Fold:
					type = ResourceHelper.GetString("Elements/OpeningConstruction/CasementType/Fold");
					break;
				case CasementType.LiftSlideTilt:
					type = ResourceHelper.GetString("Elements/OpeningConstruction/CasementType/LiftSlideTilt");
					break;
				case CasementType.Swing:
					type = ResourceHelper.GetString("Elements/OpeningConstruction/CasementType/Swing");
					break;
				case CasementType.SlideTilt:
					type = ResourceHelper.GetString("Elements/OpeningConstruction/CasementType/SlideTilt");
					break;
			}
			string hinge;
			switch (this.hinge)
			{
				case HingePlacement.Left:
				default:
					hinge = ResourceHelper.GetString("Elements/OpeningConstruction/HingePlacement/Left");
					break;
				case HingePlacement.Right:
					hinge = ResourceHelper.GetString("Elements/OpeningConstruction/HingePlacement/Right");
					break;
				case HingePlacement.Top:
					hinge = ResourceHelper.GetString("Elements/OpeningConstruction/HingePlacement/Top");
					break;
				case HingePlacement.Bottom:
					hinge = ResourceHelper.GetString("Elements/OpeningConstruction/HingePlacement/Bottom");
					break;
			}
			string fill = ResourceHelper.GetString("Elements/OpeningConstruction/Casement");
			// The result starts with a space and joins the type text, hinge text and casement
			// text.
			string s = String.Format(" {0} mit {1} / {2}", type, hinge, fill);
			return s;
		}

		/// <summary>
		/// Gets the result raster width in grid cell units
		/// </summary>
		/// <returns>A non-zero number if there's a valid raster, otherwise zero</returns>
		public double GetRasterWidth()
		{
			// Width is the difference of the raster points, not of node indices; e.g. points at x
			// 0.5 and 1.7 give 1.2.
			Vector2 pos = parent.Raster.GetRasterPoint(this.nodeLeftBottom);
			double right = parent.Raster.GetRasterPoint(this.nodeRightTop).x;
			return right - pos.x;
		}

		/// <summary>
		/// Gets the result raster height in grid cell units
		/// </summary>
		/// <returns>A non-zero number if there's a valid raster, otherwise zero</returns>
		public double GetRasterHeight()
		{
			Vector2 pos = parent.Raster.GetRasterPoint(this.nodeLeftBottom);
			double top = parent.Raster.GetRasterPoint(this.nodeRightTop).y;
			return top - pos.y;
		}

		/// <summary>
		/// Validates that the hinge placement and position fit the casement type
		/// </summary>
		public bool ValidateHinge()
		{
			// Returns true only when the hinge was changed. Side-hinged types accept only Left or
			// Right and fall back to Left; Hopper is forced to Bottom and Awning to Top; Fixed,
			// pivot and Slide types keep whatever hinge is set.
			HingePlacement old = hinge;
			switch (this.type)
			{
				case CasementType.Turn:
				case CasementType.TurnTilt:
				case CasementType.LiftTurn:
				case CasementType.LiftSlide:
				case CasementType.Fold:
				case CasementType.LiftSlideTilt:
				case CasementType.Swing:
				case CasementType.SlideTilt:
					if ((hinge == HingePlacement.Bottom) ||
						(hinge == HingePlacement.Top))
					{
						hinge = HingePlacement.Left;
					}
					break;
				case CasementType.Hopper:
					hinge = HingePlacement.Bottom;
					break;
				case CasementType.Awning:
					hinge = HingePlacement.Top;
					break;
			}
			return (hinge != old);
		}

		/// <summary>
		/// Creates the symbol describing the type of casement applied
		/// </summary>
		/// <returns>A non-empty (possibly empty) collection of lines</returns>
		public Line2List CreateTypeSymbol()
		{
			Line2List lines = new Line2List();
			// Without a shape or with an empty outline an empty list is returned, never null.
			if (this.shape == null)
			{
				return lines;
			}
			else
			{
				if ((this.shape.Contour == null) || (this.shape.Contour.PointCount == 0))
				{
					return lines;
				}
			}

			// The symbol is fitted to the filling outline if there is a filling, otherwise to the
			// inner frame contour, otherwise to the outer outline.
			Poly2 probe;
			if (this.filling != null)
			{
				probe = new Poly2(this.filling.Shape.Contour);
			}
			else if (this.CreateFrame == true)
			{
				probe = this.CreateInnerContour();
			}
			else
			{
				probe = (Poly2)this.shape.Contour.Clone();
			}
			BBox2 box = probe.GetBBox();
			Vector2 center = box.GetCenter();
			switch (this.type)
			{
				case CasementType.Fixed:
					// The fixed symbol is a cross 0.12 wide and high centred in the box.
					int xx = lines.Add(new Line2(new Vector2(center.x, center.y - 0.06), new Vector2(center.x, center.y + 0.06)));
					int yy = lines.Add(new Line2(new Vector2(center.x - 0.06, center.y), new Vector2(center.x + 0.06, center.y)));
					break;
				case CasementType.Turn:
				case CasementType.Hopper:
				case CasementType.Awning:
				case CasementType.Swing:
					CreateHingeSymbol(hinge, box, center, lines);
					break;
				case CasementType.TurnTilt:
					// The bottom triangle shows the tilt action, the second one the turn action on
					// the hinge side.
					CreateHingeSymbol(HingePlacement.Bottom, box, center, lines);
					CreateHingeSymbol(hinge, box, center, lines);
					break;
				case CasementType.LiftTurn:
					CreateHingeSymbol(hinge, box, center, lines);
					// Lift-turn adds a plain arrow upward from the centre in addition to the hinge
					// triangle.
					CreateHingeSymbol(HingePlacement.Bottom, center, lines, false);
					break;
				case CasementType.HoriPivot:
					int a = lines.Add(new Line2(new Vector2(box.min.x, center.y), new Vector2(box.max.x, center.y)));
					CreatePivotSymbol(box, center, lines);
					break;
				case CasementType.VertPivot:
					int b = lines.Add(new Line2(new Vector2(center.x, box.min.y), new Vector2(center.x, box.max.y)));
					CreatePivotSymbol(box, center, lines);
					break;
				case CasementType.Slide:
					CreateHingeSymbol(hinge, center, lines, false);
					break;
				case CasementType.LiftSlide:
					CreateHingeSymbol(hinge, center, lines, true);
					break;
				case CasementType.Fold:
					if (hinge == HingePlacement.Left)
					{
						// Fold lines run from the hinge side corners to the opposite side, ending
						// 30% of the height inward; with height 1.0 they end 0.3 below the top and
						// 0.3 above the bottom.
						int yzop = lines.Add(new Line2(new Vector2(box.min.x, box.max.y), new Vector2(box.max.x, box.max.y - 0.3 * box.Height)));
						int yzop3 = lines.Add(new Line2(new Vector2(box.min.x, box.min.y), new Vector2(box.max.x, box.min.y + 0.3 * box.Height)));
					}
					else
					{
						int yzop2 = lines.Add(new Line2(new Vector2(box.max.x, box.max.y), new Vector2(box.min.x, box.max.y - 0.3 * box.Height)));
						int yzop6 = lines.Add(new Line2(new Vector2(box.max.x, box.min.y), new Vector2(box.min.x, box.min.y + 0.3 * box.Height)));
					}
					break;
				case CasementType.LiftSlideTilt:
					CreateHingeSymbol(HingePlacement.Bottom, box, center, lines);
					CreateHingeSymbol(hinge, center, lines, true);
					break;
				case CasementType.SlideTilt:
					CreateHingeSymbol(HingePlacement.Bottom, box, center, lines);
					CreateHingeSymbol(hinge, center, lines, false);
					break;
				default:
					break;
			}
			// Lines are clipped to the probe contour, so symbol parts reaching beyond a
			// non-rectangular outline are cut off.
			return probe.CreateClippedLines(lines, true);
		}

		private static void CreateHingeSymbol(HingePlacement hinge, BBox2 box, Vector2 center, ILine2List lines)
		{
			switch (hinge)
			{
				case HingePlacement.Left:
					// Each hinge triangle starts at the two corners of the hinge side and meets at
					// the middle of the opposite side.
					int zap = lines.Add(new Line2(new Vector2(box.min), new Vector2(box.max.x, center.y)));
					int zap2 = lines.Add(new Line2(new Vector2(box.min.x, box.max.y), new Vector2(box.max.x, center.y)));
					break;
				case HingePlacement.Right:
					int zap3 = lines.Add(new Line2(new Vector2(box.max), new Vector2(box.min.x, center.y)));
					int zap4 = lines.Add(new Line2(new Vector2(box.max.x, box.min.y), new Vector2(box.min.x, center.y)));
					break;
				case HingePlacement.Top:
					int zap5 = lines.Add(new Line2(new Vector2(box.min.x, box.max.y), new Vector2(center.x, box.min.y)));
					int zap6 = lines.Add(new Line2(new Vector2(box.max), new Vector2(center.x, box.min.y)));
					break;
				case HingePlacement.Bottom:
					int zap7 = lines.Add(new Line2(new Vector2(box.min), new Vector2(center.x, box.max.y)));
					int zap8 = lines.Add(new Line2(new Vector2(box.max.x, box.min.y), new Vector2(center.x, box.max.y)));
					break;
			}
		}

		private static void CreateHingeSymbol(HingePlacement hinge, Vector2 center, ILine2List lines, bool lift)
		{
			// The arrow is 0.24 long, centred, pointing toward +x for a Left hinge; each tip goes
			// back 0.06 and sideways 0.03.
			Line2 L = new Line2(new Vector2(center.x - 0.12, center.y), new Vector2(center.x + 0.12, center.y));
			Line2 arrow = new Line2(new Vector2(L.p2.x - 0.06, L.p2.y + 0.03), new Vector2(L.p2));
			Line2 arrow2 = new Line2(new Vector2(L.p2.x - 0.06, L.p2.y - 0.03), new Vector2(L.p2));
			double angle = 0.0;
			// Other hinges rotate the whole arrow about the centre: Right by pi, Bottom by pi/2,
			// Top by 3pi/2.
			switch (hinge)
			{
				case HingePlacement.Right:
					angle = Math.PI; break;
				case HingePlacement.Top:
					angle = 3.0 * Math.PI / 2.0; break;
				case HingePlacement.Bottom:
					angle = Math.PI / 2.0; break;
				case HingePlacement.Left:
				default: break;
			}
			Line2 liftLine = null;
			if (lift == true)
			{
				// The lift tick sits at the arrow tail, 0.03 long; it points up before rotation
				// when the angle exceeds pi/2 and down otherwise.
				liftLine = new Line2(new Vector2(center.x - 0.12, center.y), new Vector2(center.x - 0.12, (angle > Math.PI / 2.0) ? (center.y + 0.03) : (center.y - 0.03)));
			}
			if (angle != 0.0)
			{
				L.Rotate(center, angle);
				arrow.Rotate(center, angle);
				arrow2.Rotate(center, angle);
				if (liftLine != null)
				{
					liftLine.Rotate(center, angle);
				}
			}
			lines.Add(L);
			int arrowID = lines.Add(arrow);
			int arrow2ID = lines.Add(arrow2);
			if (liftLine != null)
			{
				int liftLineID = lines.Add(liftLine);
			}
		}

		private static void CreatePivotSymbol(BBox2 box, Vector2 center, ILine2List lines)
		{
			// The pivot symbol is a diamond through the midpoints of the four box sides.
			int bar0 = lines.Add(new Line2(new Vector2(box.min.x, center.y), new Vector2(center.x, box.min.y)));
			int bar1 = lines.Add(new Line2(new Vector2(center.x, box.min.y), new Vector2(box.max.x, center.y)));
			int bar2 = lines.Add(new Line2(new Vector2(box.max.x, center.y), new Vector2(center.x, box.max.y)));
			int bar3 = lines.Add(new Line2(new Vector2(center.x, box.max.y), new Vector2(box.min.x, center.y)));
		}

		/// <summary>
		/// Reconstructs a message link, serialized with ID
		/// </summary>
		/// <param name="parentConstruction">The non-empty parent construction, where to look for the proper sender/receiver objects</param>
		public override void ReconstructReferences(Construction parentConstruction)
		{
			base.ReconstructReferences(parentConstruction);
			// The filling and each fitting are relinked to this casement, not to the construction.
			if (filling != null)
			{
				filling.ReconstructReferences(this);
			}
			if (this.fittings != null)
			{
				foreach (FittingBase fit in this.fittings)
				{
					fit.ReconstructReferences(this);
				}
			}
		}

		/// <summary>
		/// Re-computes any internal rendering geometry, without a visualization being available. Can be used to minimize content
		/// during browser generation for example
		/// </summary>
		protected internal virtual void ComputeGeometry()
		{
			// The outline is inflated in place by the overlap, so the inner contour, the filling
			// and the frame extensions below are all derived from the enlarged outline, not the
			// raster cell.
			if (CyMath.Util.NearZero(this.overlap) == false)
			{
				bool res = this.shape.Contour.Inflate(overlap);
			}
			Poly2 probe;
			if (this.CreateFrame == true)
			{
				probe = this.CreateInnerContour();
			}
			else
			{
				probe = (Poly2)this.shape.Contour.Clone();
			}
			if (this.filling != null)
			{
				this.filling.ComputeGeometry(probe);
			}
			foreach (ElementBase elem in this.elements)
			{
				ElementFrameExtension efe = elem as ElementFrameExtension;
				if (efe != null)
				{
					// External extensions are measured from the outer outline, internal ones from
					// the inner contour that the filling also uses.
					Poly2 baseContour = (efe.External == true) ? this.shape.Contour : probe;
					// An edge index outside the contour's edge range leaves that extension's edges
					// unchanged instead of throwing.
					if (efe.PosID < 0)
					{
						continue;
					}
					if (efe.PosID >= baseContour.EdgeCount)
					{
						continue;
					}
					baseContour.GetEdge(efe.PosID, efe.Edge1);
					// The second edge is offset by the profile width, positive for an external
					// extension and negative for an internal one, so the two extension kinds lie
					// on opposite sides of their base edge.
					efe.Edge1.CreateParallel((efe.External == true) ? efe.Profile.Width : -efe.Profile.Width, efe.Edge2);
					// Both ends are lengthened by 1.0 so that the offset edge crosses the contour
					// and clipping can trim it to the exact chord.
					efe.Edge2.Extend(1.0, 1.0);
					Line2List existing = baseContour.CreateClippedLines(efe.Edge2, true);
					// Only a single clipped segment is taken over; with none or several, the
					// extended parallel edge stays as it is.
					if (existing.Count != 1)
					{
						continue;
					}
					// A chord of 0.01 or less is discarded and the unclipped extended edge is
					// kept.
					if (existing[0].Length > MinEdgeLength)
					{
						efe.Edge2.CopyValuesFrom(existing[0]);
					}
				}
			}
		}
		#endregion
	}
}
