/*
 * Abstract base for frame elements that hold two raster nodes inside the parent frame's
 * construction raster. The nodes are private copies: constructors copy supplied nodes or default
 * to nodes (0,0) and (1,1) on the construction raster. Later changes go through CopyValuesFrom
 * into the same node objects. The profile comes from the construction's default frame profile.
 */
using System;
using System.Runtime.Serialization;
using Brivelin.PrilaZo;

namespace Brivelin.CyAEC.Elements.OpeningConstruction
{

	[Serializable()]
    public abstract class ElementFrame : ElementBase, ICopyable<ElementFrame>
	{
		/// <summary>
		/// Readonly reference whose content changes only through CopyValuesFrom, so holders of
		/// Node1 see the updates.
		/// </summary>
		protected readonly RasterNode node1;
		protected readonly RasterNode node2;


		public ElementFrame(FrameBase parentFrame) : this(parentFrame, null, null)
		{
		}

		public ElementFrame(FrameBase parentFrame, RasterNode node1, RasterNode node2)
			: base(parentFrame, parentFrame.Parent.DefaultFrameProfile)
		{
			if (node1 != null)
			{
				this.node1	= new RasterNode(node1);
			}
			else
			{
				this.node1	= new RasterNode(parentFrame.Parent.Raster, 0, 0);
			}
			if (node2 != null)
			{
				this.node2	= new RasterNode(node2);
			}
			else
			{
				this.node2	= new RasterNode(parentFrame.Parent.Raster, 1, 1);
			}
		}


		public ElementFrame(ElementFrame source) : base((ElementBase)source)
		{
			if (source == null)
			{
				throw new BaseArgumentNullException("source");
			}

			this.node1	= new RasterNode(source.node1);
			this.node2	= new RasterNode(source.node2);
		}

		protected ElementFrame(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			this.node1				= (RasterNode)info.GetValue("node1", typeof(RasterNode));
			this.node2				= (RasterNode)info.GetValue("node2", typeof(RasterNode));
		}

		

		/// <summary>
		/// Delegates to the destination so that an override of CopyValuesFrom in its subclass runs.
		/// </summary>
		public void CopyValuesTo(ElementFrame destination)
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
		public virtual void CopyValuesFrom(ElementFrame source)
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
			this.node1.CopyValuesFrom(source.node1);
			this.node2.CopyValuesFrom(source.node2);
		}

		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
			info.AddValue("node1", node1);
			info.AddValue("node2", node2);
		}


		public RasterNode Node1
        {
			get
			{
				return node1;
			}
        }
        public RasterNode Node2
        {
			get
			{
				return node2;
			}
        }

	}
}
