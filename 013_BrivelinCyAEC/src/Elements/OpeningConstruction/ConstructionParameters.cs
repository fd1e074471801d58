using System;
using System.Collections.Generic;
using System.Text;
using System.Runtime.Serialization;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Collections;
using Brivelin.PrilaZo.Serialization;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Util = Brivelin.CyMath.Util;

namespace Brivelin.CyAEC.Elements.OpeningConstruction
{
	/// <summary>
	/// The base class for various fittings that can be defined at a <see cref="Casement"/>.
	/// </summary>
	[Serializable]
	public abstract class FittingBase : ICloneable, ICopyable<FittingBase>, ISerializable
	{
		protected Casement parent;
		protected RefPosType refPosFitting;
		protected RefPosType refPosCasement;
		protected Vector2 offset;

		#region Implementation of ICloneable
		public abstract object Clone();
		#endregion

		#region Implementation of ICopyable<FittingBase>
		public void CopyValuesTo(FittingBase destination)
		{
			if (destination == null)
				throw new BaseArgumentNullException("destination");

			// Copying onto itself does nothing, which avoids a redundant round trip through
			// CopyValuesFrom.
			if (destination == this)
				return;

			destination.CopyValuesFrom(this);
		}

		public virtual void CopyValuesFrom(FittingBase source)
		{
			if (source == null)
				throw new BaseArgumentNullException("source");

			if (source == this)
				return;

			// DeepCopyFieldsTo is private, so a subclass that overrides this method must call the
			// base implementation to copy the shared fields.
			source.DeepCopyFieldsTo(this);
		}
		#endregion

		#region Implementation of ISerializable
		public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			info.AddValue("refPosFitting", this.refPosFitting);
			info.AddValue("refPosCasement", this.refPosCasement);
			info.AddValue("offset", this.offset);
		}
		#endregion

		/// <summary>
		/// Constructs a fitting of a specified <see cref="Casement">parent casement</see>.
		/// </summary>
		/// <param name="parentCasement">The parent casement.</param>
		/// <exception cref="BaseArgumentNullException">
		/// <paramref name="parentCasement"/> is <c>null</c>.
		/// </exception>
		public FittingBase(Casement parentCasement)
		{
			if (parentCasement == null) {
				throw new BaseArgumentNullException("parentCasement");
			}

			this.parent = parentCasement;
			// A new fitting starts aligned at the bottom-left of both the fitting and the
			// casement, with a zero offset.
			this.refPosFitting = RefPosType.LeftBottom;
			this.refPosCasement = RefPosType.LeftBottom;
			this.offset = new Vector2();
		}

		/// <summary>
		/// Constructs a new fitting based on an existing one. This constructor copies the data of <paramref name="srcInfo"/> and does not store a reference.
		/// </summary>
		/// <param name="srcInfo">The base object.</param>
		public FittingBase(FittingBase srcInfo)
		{
			if (srcInfo == null) {
				throw new BaseArgumentNullException("srcInfo");
			}

			// The offset is still null here, so DeepCopyFieldsTo creates a new Vector2 instead of
			// sharing the source's.
			srcInfo.DeepCopyFieldsTo(this);
		}

		/// <summary>
		/// Restores a fitting during deserialization.
		/// </summary>
		/// <param name="info">The serialization information.</param>
		/// <param name="context">The streaming context.</param>
		protected FittingBase(SerializationInfo info, StreamingContext context)
		{
			// The parent casement is not part of the saved data. It is null after deserialization
			// until ReconstructReferences sets it.
			this.refPosFitting = (RefPosType)info.GetValue("refPosFitting", typeof(RefPosType));
			this.refPosCasement = (RefPosType)info.GetValue("refPosCasement", typeof(RefPosType));
			this.offset = (Vector2)info.GetValue("offset", typeof(Vector2));
		}

		/// <summary>
		/// Gets the casement that owns the fitting.
		/// </summary>
		public Casement Parent
		{
			get { return this.parent; }
		}

		/// <summary>
		/// Sets or gets the reference point of the fitting.
		/// </summary>
		public RefPosType RefPosFitting
		{
			get { return this.refPosFitting; }
			set { this.refPosFitting = value; }
		}

		/// <summary>
		/// Sets or gets the reference point of the casement.
		/// </summary>
		public RefPosType RefPosCasement
		{
			get { return this.refPosCasement; }
			set { this.refPosCasement = value; }
		}

		/// <summary>
		/// Gets the offset of the fitting (relative to the reference points).
		/// </summary>
		public Vector2 Offset
		{
			get { return this.offset; }
		}

		/// <summary>
		/// Computes the geometry of the fitting.
		/// </summary>
		protected internal abstract void ComputeGeometry();

		/// <summary>
		/// Reconstructs references (parent objects etc.) to the specified <see cref="Casement">parent casement</see>.
		/// </summary>
		/// <param name="parentCasement">The new parent casement.</param>
		protected internal virtual void ReconstructReferences(Casement parentCasement)
		{
			// Called after deserialization or after moving the fitting, because the parent is
			// neither saved nor replaced by copying.
			this.parent = parentCasement;
		}

		/// <summary>
		/// Deep-copies the storable data fields of this fitting to the destination.
		/// </summary>
		/// <param name="destination">The destination fitting.</param>
		private void DeepCopyFieldsTo(FittingBase destination)
		{
			// The parent reference is shared and not cloned, so a copied fitting still belongs to
			// the source's casement until ReconstructReferences moves it.
			destination.parent = this.parent;
			destination.refPosFitting = this.refPosFitting;
			destination.refPosCasement = this.refPosCasement;

			// An offset that already exists is updated in place, so a Vector2 returned earlier by
			// Offset reflects the copied values.
			if (destination.offset == null)
				destination.offset = new Vector2(this.offset);
			else
				destination.offset.CopyValuesFrom(this.offset);
		}
	}

	/// <summary>
	/// A base class for parameters that define the length of a construction and position casements.
	/// </summary>
	[Serializable]
	public abstract class Parameter : ICloneable, ICopyable<Parameter>, ISerializable
	{
		protected Construction parent;
		protected string name;
		protected readonly RasterNode node0;
		protected readonly RasterNode node1;
		protected RasterNode node2;
		protected double length;
		protected double distance;
		protected bool fixedLengthsOnly;
		protected BaseList<double> fixedLengths;
		private bool handled;

		#region Implementation of ICloneable 
		public abstract object Clone();
		#endregion

		#region Implementation of ICopyable<Parameter>
		public virtual void CopyValuesTo(Parameter destination)
		{
			if (destination == null)
				throw new BaseArgumentNullException("destination");

			if (destination == this)
				return;

			destination.CopyValuesFrom(this);
		}

		public virtual void CopyValuesFrom(Parameter source)
		{
			if (source == null)
				throw new BaseArgumentNullException("source");

			if (source == this)
				return;

			source.DeepCopyFieldsTo(this);
		}
		#endregion

		#region Implementation of ISerializable
		/// <summary>
		/// The parent construction is not saved. After deserialization parent is null until
		/// ReconstructReferences is called, and CreateBaseLine and GetBBox need it.
		/// </summary>
		public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			info.AddValue("name", this.name);
			info.AddValue("node0", this.node0);
			info.AddValue("node1", this.node1);
			info.AddValue("node2", this.node2);

			info.AddValue("length", this.length);
			info.AddValue("distance", this.distance);
			info.AddValue("fixedLengthsOnly", this.fixedLengthsOnly);
			info.AddValue("fixedLengths", this.fixedLengths);
		}
		#endregion

		/// <summary>
		/// Constructs a parameter with two raster nodes.
		/// </summary>
		/// <param name="parentConstruction">The parent construction.</param>
		/// <param name="name">The name of the parameter.</param>
		/// <param name="node0x">The <see cref="RasterNode.NodeX"/> of the first node.</param>
		/// <param name="node0y">The <see cref="RasterNode.NodeY"/> of the first node.</param>
		/// <param name="node1x">The <see cref="RasterNode.NodeX"/> of the second node.</param>
		/// <param name="node1y">The <see cref="RasterNode.NodeY"/> of the second node.</param>
		/// <param name="length">The length of the parameter.</param>
		/// <param name="distance">The distance to the construction edge.</param>
		public Parameter(Construction parentConstruction, string name, int node0x, int node0y, int node1x, int node1y, double length, double distance)
			: this(parentConstruction, name, node0x, node0y, node1x, node1y, -1, -1, length, distance)
		{
		}

		/// <summary>
		/// Constructs a parameter with two or three raster nodes.
		/// </summary>
		/// <param name="parentConstruction">The parent construction.</param>
		/// <param name="name">The name of the parameter.</param>
		/// <param name="node0x">The <see cref="RasterNode.NodeX"/> of the first node.</param>
		/// <param name="node0y">The <see cref="RasterNode.NodeY"/> of the first node.</param>
		/// <param name="node1x">The <see cref="RasterNode.NodeX"/> of the second node.</param>
		/// <param name="node1y">The <see cref="RasterNode.NodeY"/> of the second node.</param>
		/// <param name="node2x">The <see cref="RasterNode.NodeX"/> of the third node.</param>
		/// <param name="node2y">The <see cref="RasterNode.NodeY"/> of the third node.</param>
		/// <param name="length">The length of the parameter.</param>
		/// <param name="distance">The distance to the construction edge.</param>
		public Parameter(Construction parentConstruction, string name, int node0x, int node0y, int node1x, int node1y, int node2x, int node2y, double length, double distance)
		{
			if (parentConstruction == null) {
				throw new BaseArgumentNullException("parentConstruction");
			}

			this.parent = parentConstruction;
			this.name = name;
			this.node0 = new RasterNode(parentConstruction.Raster, node0x, node0y);
			this.node1 = new RasterNode(parentConstruction.Raster, node1x, node1y);
			// A negative X or Y for the third node means there is no third node. The two-node
			// constructor passes -1 for both, so node2 stays null.
			if (node2x < 0 || node2y < 0) {
				this.node2 = null;
			} else {
				this.node2 = new RasterNode(parentConstruction.Raster, node2x, node2y);
				// if the nodes are not given in increasing order, switch the point indices
				if ((node1y == node2y && node1x > node2x) || (node1x == node2x && node1y > node2y)) {
					RasterNode tempNode = new RasterNode(this.node2);
					this.node2.CopyValuesFrom(this.node1);
					this.node1.CopyValuesFrom(tempNode);
				}
			}

			this.length = length;
			this.distance = distance;
			// No fixed lengths at first. The list stays null until FixedLengths is read or a list
			// is copied in.
			this.fixedLengthsOnly = false;
			this.fixedLengths = null;
		}

		/// <summary>
		/// Constructs a new parameter from an existing one. This constructor copies the data of <paramref name="srcParam"/>.
		/// </summary>
		/// <param name="srcParam">The base object.</param>
		public Parameter(Parameter srcParam)
		{
			if (srcParam == null) {
				throw new BaseArgumentNullException("srcParam");
			}

			// DeepCopyFieldsTo copies values into the existing destination nodes and never creates
			// them. These nodes must exist before the call below, or it fails on null.
			this.node0 = new RasterNode(srcParam.node0);
			this.node1 = new RasterNode(srcParam.node1);
			// If this node2 is null, DeepCopyFieldsTo leaves it null, because the source has none
			// either.
			this.node2 = srcParam.node2 != null ? new RasterNode(srcParam.node2) : null;

			srcParam.DeepCopyFieldsTo(this);
		}

		/// <summary>
		/// Restores a parameter during deserialization.
		/// </summary>
		/// <param name="info">The serialization information.</param>
		/// <param name="context">The streaming context.</param>
		protected Parameter(SerializationInfo info, StreamingContext context)
		{
			// The parent is not restored here. The caller must call ReconstructReferences before
			// using the raster.
			this.name = info.GetString("name");
			this.node0 = (RasterNode)info.GetValue("node0", typeof(RasterNode));
			this.node1 = (RasterNode)info.GetValue("node1", typeof(RasterNode));
			this.node2 = (RasterNode)info.GetValue("node2", typeof(RasterNode));

			this.length = info.GetDouble("length");
			this.distance = info.GetDouble("distance");
			this.fixedLengthsOnly = info.GetBoolean("fixedLengthsOnly");
			this.fixedLengths = (BaseList<double>)info.GetValue("fixedLengths", typeof(BaseList<double>));
		}

		/// <summary>
		/// Gets or sets the name of the parameter.
		/// </summary>
		public string Name
		{
			get { return this.name; }
			set { this.name = value; }
		}

		/// <summary>
		/// Gets the first raster node of the parameter.
		/// </summary>
		public RasterNode Node0
		{
			get { return this.node0; }
		}

		/// <summary>
		/// Gets the second raster node of the parameter.
		/// </summary>
		public RasterNode Node1
		{
			get { return this.node1; }
		}

		/// <summary>
		/// Gets the third raster node of the parameter.
		/// </summary>
		public RasterNode Node2
		{
			get { return this.node2; }
		}

		/// <summary>
		/// Gets or sets the length of the parameter.
		/// </summary>
		public double Length
		{
			get { return this.length; }
			set { this.length = value; }
		}

		/// <summary>
		/// Gets or sets the distance to the construction's edge.
		/// </summary>
		public double Distance
		{
			get { return this.distance; }
			set { this.distance = value; }
		}

		/// <summary>
		/// Gets or sets a value indicating whether only the lengths included in <see cref="FixedLengths"/> are possible.
		/// </summary>
		public bool FixedLengthsOnly
		{
			get { return this.fixedLengthsOnly; }
			set { this.fixedLengthsOnly = value; }
		}

		/// <summary>
		/// Gets fixed length of the parameter. When no fixed lengths are defined, an empty list is returned. The list is created when this property is first accessed.
		/// </summary>
		public BaseList<double> FixedLengths
		{
			// The list is created on first read, so this getter never returns null. Reading it on
			// a parameter that had no list changes the null state that is copied and saved.
			get {
				if (this.fixedLengths == null) {
					this.fixedLengths = new BaseList<double>();
				}
				return this.fixedLengths;
			}
		}

		/// <summary>
		/// Gets a value indicating whether the parameter is horizontal.
		/// </summary>
		public virtual bool IsHorizontal
		{
			// Compares only node0 and node1. When they coincide, the parameter counts as both
			// horizontal and vertical.
			get { return node0.NodeY == node1.NodeY; }
		}

		/// <summary>
		/// Gets a value indicating whether the parameter is vertical.
		/// </summary>
		public virtual bool IsVertical
		{
			get { return node0.NodeX == node1.NodeX; }
		}

		/// <summary>
		/// Gets or sets a value indicating whether the parameter has been handled.
		/// </summary>
		public bool Handled
		{
			get { return this.handled; }
			set { this.handled = value; }
		}

		/// <summary>
		/// Gets the 2D bounding box of the parameter without the width of the casements. The base line is used, and a height of 200mm is assumed.
		/// </summary>
		/// <returns>The bounding box of the parameter.</returns>
		public BBox2 GetBBox()
		{
			Line2 baseLine = CreateBaseLine();
			if (!Util.NearZero(baseLine.Length)) {
				baseLine.CreateParallel(this.distance, baseLine);
				Line2 parallel1 = baseLine.CreateParallel(0.1);
				Line2 parallel2 = baseLine.CreateParallel(-0.1);
				Brivelin.CyMath.Geo2D.BBox2 bbox = parallel1.GetBBox();
				bbox.AddBounds(parallel2.GetBBox());
				return bbox;
			} else {
				// With a zero-length line there is no direction to take a parallel from. The
				// orientation flags pick the axis to shift along instead.
				if (this.IsHorizontal) {
					baseLine.Translate(0, this.distance);
				} else {
					baseLine.Translate(this.distance, 0);
				}
				return new Brivelin.CyMath.Geo2D.BBox2(baseLine.p1.x - 0.1, baseLine.p1.y - 0.1, baseLine.p1.x + 0.1, baseLine.p1.y + 0.1);
			}
		}

		/// <summary>
		/// Returns the type class name.
		/// </summary>
		/// <returns>The type class name.</returns>
		public abstract string GetTypeName();

		/// <summary>
		/// Creates a base line for the parameter (not for frame parameters!).
		/// </summary>
		/// <returns>The base line.</returns>
		public abstract Line2 CreateBaseLine();

		/// <summary>
		/// Reconstructs references (parent objects etc.) to the specified <see cref="Construction">parent construction</see>.
		/// </summary>
		/// <param name="parentConstruction">The new parent construction.</param>
		public virtual void ReconstructReferences(Construction parentConstruction)
		{
			// Only the construction is set here. The nodes keep their own raster reference, which
			// RasterNode.ReconstructReferences updates.
			this.parent = parentConstruction;
		}

		/// <summary>
		/// Deep-copies the storable data fields of this parameter to the destination.
		/// </summary>
		/// <param name="destination">The destination parameter.</param>
		private void DeepCopyFieldsTo(Parameter destination)
		{
			// The parent reference is shared, not duplicated. A clone still points at the source
			// construction until ReconstructReferences is called.
			destination.parent = this.parent;
			destination.name = this.name;

			destination.node0.CopyValuesFrom(this.node0);
			destination.node1.CopyValuesFrom(this.node1);
			// The destination's node2 follows the source: it is dropped when the source has none,
			// created when missing, and otherwise updated in place.
			if (this.node2 == null) {
				destination.node2 = null;
			} else if (destination.node2 == null) {
				destination.node2 = new RasterNode(this.node2);
			} else {
				destination.node2.CopyValuesFrom(this.node2);
			}

			destination.length = this.length;
			destination.distance = this.distance;
			destination.fixedLengthsOnly = this.fixedLengthsOnly;
			// A null list on the source stays null on the destination rather than becoming empty.
			// This keeps the lazy creation in FixedLengths intact. An existing destination list is
			// cleared and refilled, so outside references to it see the new values.
			if (this.fixedLengths != null) {
				if (destination.fixedLengths == null) {
					destination.fixedLengths = new BaseList<double>(this.fixedLengths.Count);
				} else {
					destination.fixedLengths.Clear();
				}
				destination.fixedLengths.AddRange(this.fixedLengths);
			} else {
				destination.fixedLengths = null;
			}
		}
	}

	/// <summary>
	/// Parameter applying to frame casements.
	/// </summary>
	[Serializable]
	public class ParameterFrame : Parameter
	{
		private readonly Vector2 framePos;

		#region Implementation of ICloneable
		public override object Clone()
		{
			return new ParameterFrame(this);
		}
		#endregion

		#region Implementation of ICopyable<Parameter>
		public override void CopyValuesFrom(Parameter source)
		{
			// The base class copies the shared fields before the type check below. A source that
			// is not a ParameterFrame has already overwritten those fields when the exception is
			// thrown.
			base.CopyValuesFrom(source);

			// The base call returns early for self-copy, but that does not return from this
			// method. The check is repeated here so the frame position is not copied onto itself.
			if (source == this)
				return;

			ParameterFrame spf = source as ParameterFrame;
			if (spf == null) {
				throw new BaseArgumentException("source must be of type " + this.GetType().FullName, "source");
			}

			// framePos is readonly, so it is updated in place rather than replaced.
			this.framePos.CopyValuesFrom(spf.framePos);
		}
		#endregion

		#region Implementation of ISerializable
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
			info.AddValue("framePos", this.framePos);
		}
		#endregion

		/// <summary>
		/// Constructs a parameter with two raster nodes.
		/// </summary>
		/// <param name="parentConstruction">The parent construction.</param>
		/// <param name="name">The name of the parameter.</param>
		/// <param name="node0x">The <see cref="RasterNode.NodeX"/> of the first node.</param>
		/// <param name="node0y">The <see cref="RasterNode.NodeY"/> of the first node.</param>
		/// <param name="node1x">The <see cref="RasterNode.NodeX"/> of the second node.</param>
		/// <param name="node1y">The <see cref="RasterNode.NodeY"/> of the second node.</param>
		/// <param name="length">The length of the parameter.</param>
		/// <param name="distance">The distance to the construction edge.</param>
		public ParameterFrame(Construction parentConstruction, string name, int node0x, int node0y, int node1x, int node1y, double length, double distance)
			: base(parentConstruction, name, node0x, node0y, node1x, node1y, length, distance)
		{
			this.framePos = new Vector2();
		}

		/// <summary>
		/// Constructs a parameter with two raster nodes.
		/// </summary>
		/// <param name="parentConstruction">The parent construction.</param>
		/// <param name="name">The name of the parameter.</param>
		/// <param name="node0x">The <see cref="RasterNode.NodeX"/> of the first node.</param>
		/// <param name="node0y">The <see cref="RasterNode.NodeY"/> of the first node.</param>
		/// <param name="node1x">The <see cref="RasterNode.NodeX"/> of the second node.</param>
		/// <param name="node1y">The <see cref="RasterNode.NodeY"/> of the second node.</param>
		/// <param name="node2x">The <see cref="RasterNode.NodeX"/> of the third node.</param>
		/// <param name="node2y">The <see cref="RasterNode.NodeY"/> of the third node.</param>
		/// <param name="length">The length of the parameter.</param>
		/// <param name="distance">The distance to the construction edge.</param>
		public ParameterFrame(Construction parentConstruction, string name, int node0x, int node0y, int node1x, int node1y, int node2x, int node2y, double length, double distance)
			: base(parentConstruction, name, node0x, node0y, node1x, node1y, node2x, node2y, length, distance)
		{
			this.framePos = new Vector2();
		}

		/// <summary>
		/// Constructs a new frame parameter based on an existing one. This constructor copies the data of <paramref name="source"/> and does not store a reference.
		/// </summary>
		/// <param name="source">The base object.</param>
		public ParameterFrame(ParameterFrame source)
			: base(source)
		{
			// base(source) has already thrown on a null source, so this check is never the one
			// that fires.
			if (source == null)
				throw new BaseArgumentNullException("source");

			this.framePos = new Vector2(source.framePos);
		}

		/// <summary>
		/// Restores a parameter during deserialization.
		/// </summary>
		/// <param name="info">The serialization information.</param>
		/// <param name="context">The streaming context.</param>
		protected ParameterFrame(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			this.framePos = (Vector2)info.GetValue("framePos", typeof(Vector2));
		}

		/// <summary>
		/// Gets the frame position associated with the parameter.
		/// </summary>
		public Vector2 FramePos
		{
			get { return this.framePos; }
		}

		/// <summary>
		/// Gets a value indicating whether the parameter is weakly horizontal, i.e. parameter is horizontal and does not have an offset in Y direction.
		/// </summary>
		public override bool IsHorizontal
		{
			// For frame parameters, orientation depends on the frame position and not on the node
			// indices. A position with both components near zero counts as both horizontal and
			// vertical, and CreateBaseLine then extends along X.
			get { return Util.NearZero(this.framePos.y); }
		}

		/// <summary>
		/// Gets a value indicating whether the parameter is weakly vertical, i.e. parameter is vertical and does not have an offset in X direction.
		/// </summary>
		public override bool IsVertical
		{
			get { return Util.NearZero(this.framePos.x); }
		}

		#region Implementation of Parameter (abstract base)
		/// <summary>
		/// Creates a base line for the parameter.
		/// </summary>
		/// <returns>The base line.</returns>
		public override Line2 CreateBaseLine()
		{
			// A frame base line starts at node0 and runs length units along one axis. node1 and
			// node2 do not affect it. For example, with p0 = (2,3), length 5 and a horizontal
			// parameter, the line ends at (7,3).
			Vector2 p0 = parent.Raster.GetRasterPoint(node0);
			Vector2 p1 = new Vector2(p0);
			if (this.IsHorizontal) {
				p1.x += this.length;
			} else {
				p1.y += this.length;
			}

			return new Line2(p0, p1);
		}

		/// <summary>
		/// Returns the type class name.
		/// </summary>
		/// <returns>The type class name.</returns>
		public override string GetTypeName()
		{
			return ResourceHelper.GetString("ParameterFrame");
		}
		#endregion
	}

	/// <summary>
	/// A list of parameters, specifically not allowing duplicate entries.
	/// </summary>
	[Serializable]
	public class ParameterList : BaseList<Parameter>
	{
		#region Implementation of ICloneable
		public override object Clone()
		{
			return new ParameterList(this);
		}
		#endregion

		#region Implementation of ICopyable
		public override object Copy()
		{
			// The new list starts with a capacity equal to this count, so the copy below needs no
			// reallocation.
			ParameterList list = new ParameterList(this.Count);
			this.DeepCopyFieldsTo(list);
			return list;
		}
		#endregion

		/// <summary>
		/// Constructs an empty list of parameters.
		/// </summary>
		public ParameterList() : base()
		{
		}

		/// <summary>
		/// Constructs a new empty list of parameters based on the given capacity.
		/// </summary>
		/// <param name="capacity">The capacity of the list.</param>
		public ParameterList(int capacity) : base(capacity)
		{
		}

		/// <summary>
		/// Copy constructor.
		/// </summary>
		/// <param name="source">The original parameter list.</param>
		/// <exception cref="BaseArgumentNullException">
		/// <paramref name="source"/> is <c>null</c>.
		/// </exception>
		public ParameterList(ParameterList source) : base(source)
		{
		}

		/// <summary>
		/// Restores the list during deserialization.
		/// </summary>
		/// <param name="info">The serialization information.</param>
		/// <param name="context">The streaming context.</param>
		protected ParameterList(SerializationInfo info, StreamingContext context) : base(info, context)
		{
		}

		/// <summary>
		/// Sets all <see cref="Parameter.Handled"/> states to <c>false</c>.
		/// </summary>
		public void ResetHandledStates()
		{
			// Clears the flags so that the Contains checks report every parameter as unhandled
			// again.
			foreach (Parameter param in this) {
				param.Handled = false;
			}
		}

		/// <summary>
		/// Returns <c>true</c> if this list contains unhandled <see cref="ParameterRaster"/> objects. Does not include <see cref="ParameterFrame"/> objects.
		/// </summary>
		/// <returns><c>True</c> if this list contains any unhandled <c>RasterParameter</c>s.</returns>
		public bool ContainsUnhandledRasterParameters()
		{
			// Only ParameterRaster instances are checked. ParameterFrame entries are ignored even
			// when they are unhandled. An empty list returns false.
			foreach (Parameter param in this) {
				if (param is ParameterRaster) {
					if (!param.Handled) {
						return true;
					}
				}
			}

			return false;
		}

		/// <summary>
		/// Returns <c>true</c> if this list contains unhandled <see cref="ParameterFrame"/> objects. Does not include <see cref="ParameterRaster"/> objects.
		/// </summary>
		/// <returns><c>True</c> if this list contains any unhandled <c>FrameParamater</c>s.</returns>
		public bool ContainsUnhandledFrameParameters()
		{
			// Only ParameterFrame instances are checked. An empty list returns false.
			foreach (Parameter param in this) {
				if (param is ParameterFrame) {
					if (!param.Handled) {
						return true;
					}
				}
			}

			return false;
		}
	}

	/// <summary>
	/// Parameter applying to non-frame casements.
	/// </summary>
	[Serializable]
	public class ParameterRaster : Parameter
	{
		#region Implementation of ICloneable
		public override object Clone()
		{
			return new ParameterRaster(this);
		}
		#endregion

		#region Implementation of ICopyable<Parameter>
		public override void CopyValuesFrom(Parameter source)
		{
			// The shared fields are copied before the type check, so a source of another type has
			// already changed this object when the exception is thrown.
			base.CopyValuesFrom(source);

			if (source == this)
				return;

			if(!(source is ParameterRaster)) {
				throw new BaseArgumentException("source must be of type " + this.GetType().FullName, "source");
			}
		}
		#endregion

		/// <summary>
		/// Constructs a parameter with two raster nodes.
		/// </summary>
		/// <param name="parentConstruction">The parent construction.</param>
		/// <param name="name">The name of the parameter.</param>
		/// <param name="node0x">The <see cref="RasterNode.NodeX"/> of the first node.</param>
		/// <param name="node0y">The <see cref="RasterNode.NodeY"/> of the first node.</param>
		/// <param name="node1x">The <see cref="RasterNode.NodeX"/> of the second node.</param>
		/// <param name="node1y">The <see cref="RasterNode.NodeY"/> of the second node.</param>
		/// <param name="length">The length of the parameter.</param>
		/// <param name="distance">The distance to the construction edge.</param>
		public ParameterRaster(Construction parentConstruction, string name, int node0x, int node0y, int node1x, int node1y, double length, double distance)
			: base(parentConstruction, name, node0x, node0y, node1x, node1y, length, distance)
		{
		}

		/// <summary>
		/// Constructs a parameter with two raster nodes.
		/// </summary>
		/// <param name="parentConstruction">The parent construction.</param>
		/// <param name="name">The name of the parameter.</param>
		/// <param name="node0x">The <see cref="RasterNode.NodeX"/> of the first node.</param>
		/// <param name="node0y">The <see cref="RasterNode.NodeY"/> of the first node.</param>
		/// <param name="node1x">The <see cref="RasterNode.NodeX"/> of the second node.</param>
		/// <param name="node1y">The <see cref="RasterNode.NodeY"/> of the second node.</param>
		/// <param name="node2x">The <see cref="RasterNode.NodeX"/> of the third node.</param>
		/// <param name="node2y">The <see cref="RasterNode.NodeY"/> of the third node.</param>
		/// <param name="length">The length of the parameter.</param>
		/// <param name="distance">The distance to the construction edge.</param>
		public ParameterRaster(Construction parentConstruction, string name, int node0x, int node0y, int node1x, int node1y, int node2x, int node2y, double length, double distance)
			: base(parentConstruction, name, node0x, node0y, node1x, node1y, node2x, node2y, length, distance)
		{
		}

		/// <summary>
		/// Constructs a new raster parameter based on an existing one. This constructor copies the data of <paramref name="source"/> and does not store a reference.
		/// </summary>
		/// <param name="source">The base object.</param>
		public ParameterRaster(ParameterRaster source)
			: base(source)
		{
			// base(source) throws first on a null source, so this check is never reached with
			// null.
			if (source == null)
				throw new BaseArgumentNullException("source");
		}

		/// <summary>
		/// Restores a parameter during deserialization.
		/// </summary>
		/// <param name="info">The serialization information.</param>
		/// <param name="context">The streaming context.</param>
		protected ParameterRaster(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
		}

		#region Implementation of Parameter (abstract base)
		/// <summary>
		/// Creates a base line for the parameter.
		/// </summary>
		/// <returns>The base line.</returns>
		public override Line2 CreateBaseLine()
		{
			Brivelin.CyMath.Vector2 p0;
			Brivelin.CyMath.Vector2 p1;
			// With a third node, the line runs between node1 and node2, which the constructor put
			// in increasing order. node0 is then not used for the line.
			if(node2 != null) {
				p0 = parent.Raster.GetRasterPoint(node1);
				p1 = parent.Raster.GetRasterPoint(node2);
			} else {
				p0 = parent.Raster.GetRasterPoint(node0);
				p1 = parent.Raster.GetRasterPoint(node1);
			}

			return new Line2(p0, p1);
		}

		/// <summary>
		/// Returns the type class name.
		/// </summary>
		/// <returns>The type class name.</returns>
		public override string GetTypeName()
		{
			return ResourceHelper.GetString("ParameterRaster");
		}
		#endregion
	}

	/// <summary>
	/// Stores data for a node on a raster.
	/// </summary>
	[Serializable]
	public class RasterNode : ICloneable, ISerializable
	{
		private Raster parent;
		private int nodeX;
		private int nodeY;

		#region Implementation of ICloneable
		public virtual object Clone()
		{
			return new RasterNode(this);
		}
		#endregion

		#region Implementation of ISerializable
		/// <summary>
		/// Only the indices are written. The parent raster reference is left out and restored
		/// through ReconstructReferences.
		/// </summary>
		public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			info.AddValue("nodeX", this.nodeX);
			info.AddValue("nodeY", this.nodeY);
		}
		#endregion

		/// <summary>
		/// Creates a node on a raster.
		/// </summary>
		/// <param name="parentRaster">The raster.</param>
		public RasterNode(Raster parentRaster) : this(parentRaster, 0, 0)
		{
		}

		/// <summary>
		/// Creates a node on a raster.
		/// </summary>
		/// <param name="parentRaster">The raster.</param>
		/// <param name="rasterNodeX">The <see cref="NodeX"/>.</param>
		/// <param name="rasterNodeY">The <see cref="NodeY"/>.</param>
		public RasterNode(Raster parentRaster, int rasterNodeX, int rasterNodeY)
		{
			this.parent = parentRaster;
			this.nodeX = rasterNodeX;
			this.nodeY = rasterNodeY;
		}

		/// <summary>
		/// Constructs a new raster node based on an existing one. This constructor copies the data of <paramref name="srcNode"/> and does not store a reference.
		/// </summary>
		/// <param name="srcNode">The base object.</param>
		public RasterNode(RasterNode srcNode)
		{
			if(srcNode == null) {
				throw new BaseArgumentNullException("srcNode");
			}

			srcNode.DeepCopyFieldsTo(this);
		}

		/// <summary>
		/// Restores a raster node during deserialization.
		/// </summary>
		/// <param name="info">The serialization information.</param>
		/// <param name="context">The streaming context.</param>
		protected RasterNode(SerializationInfo info, StreamingContext context)
		{
			// The raster is not saved. Call ReconstructReferences to attach the node to a raster
			// again.
			this.nodeX = info.GetInt32("nodeX");
			this.nodeY = info.GetInt32("nodeY");
		}

		/// <summary>
		/// Nodes the raster index in X direction (x coordinate).
		/// </summary>
		public int NodeX
		{
			get { return this.nodeX; }
			set { this.nodeX = value; }
		}

		/// <summary>
		/// Nodes the raster index in Y direction (y coordinate).
		/// </summary>
		public int NodeY
		{
			get { return this.nodeY; }
			set { this.nodeY = value; }
		}

		/// <summary>
		/// Reconstructs references (parent objects etc.) to the specified <see cref="Construction">parent construction</see>.
		/// </summary>
		/// <param name="parentConstruction">The new parent construction.</param>
		internal void ReconstructReferences(Construction parentConstruction)
		{
			// parentConstruction must not be null, since its Raster is read directly.
			this.parent = parentConstruction.Raster;
		}

		/// <summary>
		/// Deep-copies the storable data fields of this node to the destination.
		/// </summary>
		/// <param name="destination">The destination node.</param>
		private void DeepCopyFieldsTo(RasterNode destination)
		{
			// The raster reference is shared, so copied nodes resolve against the same raster as
			// the source.
			destination.parent = this.parent;
			destination.nodeX = this.nodeX;
			destination.nodeY = this.nodeY;
		}

		public virtual void CopyValuesTo(RasterNode destination)
		{
			if (destination == null)
				throw new BaseArgumentNullException("destination");

			if (destination == this)
				return;

			destination.CopyValuesFrom(this);
		}

		public virtual void CopyValuesFrom(RasterNode source)
		{
			if (source == null)
				throw new BaseArgumentNullException("source");

			if (source == this)
				return;

			source.DeepCopyFieldsTo(this);
		}

		public override string ToString()
		{
			return String.Format("({0}, {1})", this.nodeX, this.nodeY);
		}
	}
}
