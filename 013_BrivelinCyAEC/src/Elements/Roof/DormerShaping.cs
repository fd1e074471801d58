using System;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using GarmeZo;

namespace Brivelin.CyAEC.Elements.Roof
{
	/// <summary>
	/// The shape of a dormer type (shed, gable, hip, triangle, trapezoidal, eyebrow, arc): the
	/// axes of its left, right and front walls, and the sections it gives the roof engine. One
	/// shaping per dormer type; DormerBaseProperties makes the one that fits its type.
	/// </summary>
	internal abstract class DormerShaping
	{
		#region Variables Definition

		protected DormerBaseProperties mProperties;

		#endregion

		#region Constructor Methods

		protected DormerShaping(DormerBaseProperties properties)
		{
			mProperties = properties;
		}

		#endregion

		#region Operations Description

		/// <summary>
		/// Axis of the left wall cut by the back plane; null when the dormer has none.
		/// </summary>
		internal abstract Line3 T(PlanePN backPlane);

		/// <summary>
		/// Axis of the right wall cut by the back plane; null when the dormer has none.
		/// </summary>
		internal abstract Line3 U(PlanePN backPlane);

		/// <summary>
		/// Axis of the front wall cut by the back plane; null when the dormer has none.
		/// </summary>
		internal abstract Line3 H(PlanePN backPlane);

		/// <summary>
		/// Adds the dormer's sections to the roof style, as dormer dormerIndex of the main roof section.
		/// </summary>
		internal abstract void W(GarmeZoSection parentSection, GarmeZoStyle destination, int dormerIndex);

		#endregion
	}
}
