using System;
using System.Runtime.Serialization;

using Brivelin.CyMath;

namespace Brivelin.CyCore
{
	/// <summary>
	/// The view manager of the document's top (plan) view; a 2D view manager that the document,
	/// the document manager and the objects tell apart by its type.
	/// </summary>
	[Serializable()]
	public class ViewManTopView : ViewMan2D
	{
		public ViewManTopView(Document doc, /*may*/Matrix4 viewTrans) : base(doc, viewTrans)
		{
		}

		public ViewManTopView(ViewManTopView/*!*/ source) : base(source)
		{
		}

		protected ViewManTopView(SerializationInfo/*!*/ info, StreamingContext context) : base(info, context)
		{
		}

		/// <summary>
		/// The clone gets a new id so it is not taken for the source view.
		/// </summary>
		public override object Clone()
		{
			ViewManTopView clone = new ViewManTopView(this);
			clone.viewManGuid = Guid.NewGuid();
			return clone;
		}
	}
}
