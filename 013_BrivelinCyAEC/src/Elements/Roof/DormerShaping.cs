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
		/// <summary>The default sections of the type (Dormer.cs).</summary>
		protected DormerShape mShape;

		#endregion

		#region Constructor Methods

		protected DormerShaping(DormerBaseProperties properties)
		{
			mProperties = properties;
		}

		#endregion

		#region Operations Description

		/// <summary>
		/// The type's default sections (front, left, right) with their wall infos become the
		/// dormer's sections.
		/// </summary>
		internal virtual void SetDefaults()
		{
			mShape.CreateSections();
			mShape.CreateWallInfos();
			mShape.FillTemplateSections();
		}

		/// <summary>
		/// Places the sections along the parent section's reference edge at the local position.
		/// </summary>
		internal virtual void UpdateLocalValues()
		{
			if (mProperties.ParentSection != null && mProperties.ParentSection.ReferenceEdge != null)
				mProperties.SetReferenceEdges(mProperties.ParentSection.ReferenceEdge);
		}

		/// <summary>
		/// The wing crease type of the dormer type; the shapes of Dormer.cs set their own, so
		/// the base keeps them.
		/// </summary>
		internal virtual void SwitchDefinitions()
		{
		}

		/// <summary>
		/// Sets the wing crease type of the left and right sections.
		/// </summary>
		protected void SetWingType(eCreaseTyp typ)
		{
			mProperties.SecLeft.RoofCreases[0].Typ = typ;
			mProperties.SecRight.RoofCreases[0].Typ = typ;
		}

		/// <summary>
		/// The sideways run of a wing rising by the height L at the left section's pitch (as the
		/// wing widths are worked out); 0 for a flat or vertical wing.
		/// </summary>
		internal virtual double GetDefaultValue(double L)
		{
			double pitch = Util.RadiansToDegrees(mProperties.SecLeft.RoofCreases[0].Pitch);
			if (pitch <= 1 || pitch >= 89)
				return 0;
			return L / Util.Tan(mProperties.SecLeft.RoofCreases[0].Pitch);
		}

		/// <summary>
		/// Lifts the sections so every crease reaches the parent roof height plus offset; the lift.
		/// </summary>
		internal double RaiseAboveParent(double offset)
		{
			return mShape.RaiseAboveParent(offset);
		}

		/// <summary>
		/// Axis of the left wall cut by the back plane; null when the dormer has none.
		/// </summary>
		internal Line3 GetLeftWallLine(PlanePN backPlane) { return mShape.GetLeftWallLine(backPlane); }

		/// <summary>
		/// Axis of the right wall cut by the back plane; null when the dormer has none.
		/// </summary>
		internal Line3 GetRightWallLine(PlanePN backPlane) { return mShape.GetRightWallLine(backPlane); }

		/// <summary>
		/// Axis of the front wall cut by the back plane; null when the dormer has none.
		/// </summary>
		internal Line3 GetFrontWallLine(PlanePN backPlane) { return mShape.GetFrontWallLine(backPlane); }

		/// <summary>
		/// Adds the dormer's sections to the roof style, as dormer dormerIndex of the main roof section.
		/// </summary>
		internal void AddSectionsToStyle(GarmeZoSection parentSection, GarmeZoStyle destination, int dormerIndex)
		{
			mShape.AddSectionsToStyle(parentSection, destination, dormerIndex);
		}

		#endregion
	}
}
