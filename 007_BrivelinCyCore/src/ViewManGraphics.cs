using System;
using System.Runtime.Serialization;

using Brivelin.CyMath;

namespace Brivelin.CyCore
{
	/// <summary>
	/// The view manager of a graphics view: a 2D view manager opened beside an existing view,
	/// which starts from that view's scale.
	/// </summary>
	[Serializable()]
	public class ViewManGraphics : ViewMan2D
	{
		public ViewManGraphics(Document doc, /*may*/Matrix4 viewTrans) : base(doc, viewTrans)
		{
		}

		public ViewManGraphics(ViewManGraphics/*!*/ source) : base(source)
		{
		}

		protected ViewManGraphics(SerializationInfo/*!*/ info, StreamingContext context) : base(info, context)
		{
		}

		/// <summary>
		/// A graphics view draws into its own view foil (the plug-ins make it the active foil), so what is drawn there
		/// belongs to this view, as in a section view: the other views don't show that foil.
		/// </summary>
		public override bool PrefersViewSpecific { get { return true; } }

		/// <summary>
		/// Takes the scale of the view the graphics view is opened from (when that is a 2D view).
		/// </summary>
		public void InitializeFromView(IView parentView)
		{
			ViewMan2D parentMan = (parentView != null && parentView.ViewMap != null) ? parentView.ViewMap.ViewMan as ViewMan2D : null;
			if (parentMan != null)
				this.Scale = parentMan.Scale;
		}

		/// <summary>
		/// The clone gets a new id so it is not taken for the source view.
		/// </summary>
		public override object Clone()
		{
			ViewManGraphics clone = new ViewManGraphics(this);
			clone.viewManGuid = Guid.NewGuid();
			return clone;
		}
	}
}
