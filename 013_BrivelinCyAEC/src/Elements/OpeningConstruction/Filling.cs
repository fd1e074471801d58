/*
 * Abstract base for what fills a casement: depth, depth offset, inside and outside material
 * indices, a 2D shape set by subclasses and an optional bar arrangement. Instances copy through
 * the private CopyValues, which also shares the parent casement reference. After deserialization
 * the parent stays null until ReconstructReferences sets it. That must happen before
 * BarArrangement is read, since its lazy creation goes through the parent. ComputeGeometry copies
 * a given inner contour into the shape and updates the bars.
 */
using System;
using System.Runtime.Serialization;
using Brivelin.CyCore.Serialization;
using Brivelin.PrilaZo;
using Brivelin.CyMath.Geo2D;
using Brivelin.CySolid.Collections;

namespace Brivelin.CyAEC.Elements.OpeningConstruction
{

	[Serializable()]
	public abstract class Filling : ICloneable, ICopyable<Filling>, ISerializable
	{
		protected Casement parent;
		
		protected double depth;
		protected double depthOffset;
		protected int matIndexInside;
		protected int matIndexOutside;

		/// <summary>
		/// Not assigned here; each subclass constructor creates it, and the copy constructor clones
		/// the source's.
		/// </summary>
		protected Shape2 shape;
		
		protected BarArrangement barArrangement;


		public abstract object Clone();
		public abstract void CreateSolids(SolidCollList solids);


		public Filling(Casement parentCasement)
		{
			if (parentCasement == null)
			{
				throw new BaseArgumentNullException("parentCasement");
			}
			this.parent				= parentCasement;
			
			// Default depth of 0.01, with both faces on material index 1.
			this.depth				= 0.01;
			this.depthOffset		= 0.0;
			this.matIndexInside		= 1;
			this.matIndexOutside	= 1;
			
			this.barArrangement		= null;
		}

		public Filling(Filling source)
		{
			if (source == null)
			{
				throw new BaseArgumentNullException("source");
			}

			this.shape = (Shape2)source.shape.Clone();

			source.CopyValues(this);
		}
		
		protected Filling(SerializationInfo info, StreamingContext context)
		{
			this.depth = info.GetDouble("depth");
			this.depthOffset = info.GetDouble("depthOffset");
			this.matIndexInside = info.GetInt32("matIndexInside");
			this.matIndexOutside = info.GetInt32("matIndexOutside");

			this.shape = (Shape2)info.GetValue("shape", typeof(Shape2));

			this.barArrangement = null;
			try
			{
				// The bar arrangement is read only when either loader version check passes; any
				// failure is logged and the filling stays without bars.
				if ((DocumentLoader.CheckFileVersion(context, 0, 6) || ConstructionLoader.CheckFileVersion(context, 0, 2)))
				{
					this.barArrangement = (BarArrangement)info.GetValue("barArrangement", typeof(BarArrangement));
				}
			}
			catch (Exception exception)
			{
				Logging.Log(this, "Element.OpeningConstruction.Filling.ctor", exception, LoggingType.Error);
			}
		}
		


		public virtual void CopyValuesTo(Filling destination)
		{
			if (destination == null)
			{
				throw new BaseArgumentNullException("destination");
			}
			if (destination == this)
			{
				return;
			}
			destination.CopyValuesFrom(this);
		}
		public virtual void CopyValuesFrom(Filling source)
		{
			if (source == null)
			{
				throw new BaseArgumentNullException("source");
			}
			if (source == this)
			{
				return;
			}
			// Scalars and bars come from CopyValues; the shape is copied into the existing
			// instance rather than replaced.
			source.CopyValues(this);
			this.shape.CopyValuesFrom(source.shape);
		}

		public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			info.AddValue("depth", depth);
			info.AddValue("depthOffset", depthOffset);
			info.AddValue("matIndexInside", matIndexInside);
			info.AddValue("matIndexOutside", matIndexOutside);

			info.AddValue("shape", shape);

			info.AddValue("barArrangement", barArrangement);
		}



		public Casement Parent
		{
			get
			{
				return parent;
			}
		}


		public double Depth
		{
			get
			{
				return depth;
			}
			set
			{
				depth = value;
			}
		}
		public double DepthOffset
		{
			get
			{
				return depthOffset;
			}
			set
			{
				depthOffset = value;
			}
		}
		public int MaterialIndex
		{
			get
			{
				// Returns -1 when the two faces differ, for example inside 2 and outside 3; the
				// setter puts one index on both faces.
				if (this.matIndexInside == this.matIndexOutside)
				{
					return this.matIndexOutside;
				}
				return -1;
			}
			set
			{
				this.matIndexInside = value;
				this.matIndexOutside = value;
			}
		}
		public int MaterialIndexInside
		{
			get
			{
				return matIndexInside;
			}
			set
			{
				matIndexInside = value;
			}
		}
		public int MaterialIndexOutside
		{
			get
			{
				return matIndexOutside;
			}
			set
			{
				matIndexOutside = value;
			}
		}
		public Shape2 Shape
		{
			get
			{
				return shape;
			}
		}

		public BarArrangement BarArrangement
		{
			get
			{
				// Created on first read with the construction's default bars profile, so merely
				// reading this property gives the filling bars.
				if (this.barArrangement == null)
				{
					this.barArrangement = new BarArrangement(this, this.parent.Parent.DefaultBarsProfile);
				}
				return this.barArrangement;
			}
		}

		internal protected virtual void ReconstructReferences(Casement parentCasement)
		{
			this.parent = parentCasement;
			if (this.barArrangement != null)
			{
				this.barArrangement.ReconstructReferences(this);
			}
		}
		
		internal protected virtual void ComputeGeometry(Poly2 innerContour)
		{
			shape.Contour.CopyValuesFrom(innerContour);
			if (barArrangement != null)
			{
				barArrangement.ComputeGeometry();
			}
		}



		private void CopyValues(Filling dst)
		{
			dst.parent					= this.parent;
			
			dst.depth					= this.depth;
			dst.depthOffset				= this.depthOffset;
			dst.matIndexInside			= this.matIndexInside;
			dst.matIndexOutside			= this.matIndexOutside;

			if (this.barArrangement != null)
			{
				if (dst.barArrangement != null)
				{
					dst.barArrangement.CopyValuesFrom(this.barArrangement);
				}
				else
				{
					// A target without bars gets a clone, a target with bars is updated in place,
					// and a source without bars clears the target's bars.
					dst.barArrangement		= (BarArrangement)this.barArrangement.Clone();
				}
			}
			else
			{
				dst.barArrangement = null;
			}
		}
	}
}
