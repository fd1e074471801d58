using Brivelin.CyCore;
using Brivelin.CyCore.Tools;
using Cursor = Brivelin.CyCore.Cursors.Cursor;

namespace Brivelin.CyAEC.Elements.Roof
{
	/// <summary>
	/// Base for tools that place an element in a roof (as CeilingElementTool for ceilings): the
	/// element under the cursor, which RoofElementToolConstraint keeps on the roof crease.
	/// </summary>
	public abstract class RoofElementTool : ToolNPoints
	{
		protected BConstructionalElement cursoringObject;

		public RoofElementTool(Document doc, BFoil foil, string undoText, Cursor cursor,
		                       ExclusiveMode exclusiveMode, int numberOfPoints)
			: base(doc, foil, undoText, cursor, exclusiveMode, numberOfPoints)
		{
			cursoringObject = null;
		}

		/// <summary>
		/// The width of the placed element (as WallElementTool: 1 unless a tool knows better);
		/// for an opening, its own width.
		/// </summary>
		public virtual double GetElementWidth()
		{
			BaseOpening opening = cursoringObject as BaseOpening;
			return opening != null ? opening.Width : 1.0;
		}

		/// <summary>
		/// Returns the cursoring element.
		/// </summary>
		public BConstructionalElement CursoringObject
		{
			get { return cursoringObject; }
		}
	}
}
