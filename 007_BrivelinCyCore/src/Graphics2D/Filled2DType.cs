namespace Brivelin.CyCore.Graphics2D
{
	/// <summary>
	/// Shape used for a filled 2D area; None means no fill.
	/// </summary>
	public enum Filled2DType
	{
		None,
		Rect,
		Poly,
		Circle,
		Ellipse,
		Arc,
		// names of another version 010 uses
		Polygon = Poly,
		RECTANGLE = Rect,
		Rectangle = Rect,
		// name of another version 024's detail uses for its filled zones
		fill = Poly,
		// names of another version 024 uses
		Solid = Poly,
		SolidColor = Poly,
		SolidFill = Poly,
		FilledAndStroked = Poly,
		TYPE2,
		// names of another version 024 uses
		NoFilling = None,
		JisauberfuellteFlaechen = Poly,
		// names of another version 024 uses
		LINES_ONLY = None,
		// names of another version 024's plug-in class uses
		INSIDE_FILLED = Poly,
		SHAPE_ONLY = None,
		AECFill = Poly
	}
}
