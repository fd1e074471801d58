// stand-in: the printout's text table of another version, in no file; each member is its own name.
namespace Brivelin.PlugIns.PsiTherm.LangRes
{
	/// <summary>Stand-in name table: each member its own name.</summary>
	internal enum eLangRes
	{
		AreaMarker,
		AreaStart,
		ArrayElement,
		BndDamp,
		Ellipse,
		IShape,
		IllegalShapeWasDrawn,
		MEnd,
		MStart,
		PolygonalLen,
		PsiValue2d,
		Rectangle,
		doubleFormat9_4,
		l2dRoomToRoom1,
		l2dRoomToRoom2,
		l2dRoomToRoom3,
		matrix,
		minus,
		numberPlusBracket,
		psiValueFor2D,
		psiValueForModule,
		psiValueForUValue
	}

	/// <summary>Stand-in for the table's hidden texts: the member's own name.</summary>
	internal static class TF
	{
		internal static string L(eLangRes id)
		{
			return id.ToString();
		}
	}

	/// <summary>Stand-in for the table's resource texts: the member's own name.</summary>
	internal static class ResourceHelper
	{
		internal static string GetString(eLangRes id)
		{
			return id.ToString();
		}
	}
}
