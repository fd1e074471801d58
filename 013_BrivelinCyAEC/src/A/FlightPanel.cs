using System;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyAEC.Elements.Stair.StairMath;
using Brivelin.PrilaZo;

namespace A
{
	/// <summary>
	/// The flight panel of a solid flight: under each step a block of its outline, from the
	/// step's top down by one rise and the panel thickness, all joined into one solid.
	/// </summary>
	internal class FlightPanel
	{
		private readonly StaircaseBase mFlight;

		internal FlightPanel(StaircaseBase flight)
		{
			mFlight = flight;
		}

		/// <summary>
		/// Builds the panel in material materialId; connectors gets each block's top outline.
		/// </summary>
		internal Brivelin.CySolid.Solid Build(int materialId, out Brivelin.CyAEC.Elements.ConnectorList connectors)
		{
			connectors = new Brivelin.CyAEC.Elements.ConnectorList();
			Brivelin.CySolid.Solid panel = null;
			double depth = mFlight.mProps.StepHeight + mFlight.mProps.FlightpanelThickness;
			foreach (StairStepBase step in mFlight.GetSteps(new StairStepBase(null, 0)))
			{
				Poly2 outline = step.GetPoly2();
				if (outline == null || outline.Points.Count < 3)
					continue;
				Poly3 bottom = new Poly3(outline, step.ZLevel - depth);
				if (outline.SignedArea < 0.0)
					bottom.Revert();
				bottom.Closed = true;
				connectors.Add(new Poly3(outline, step.ZLevel));
				Brivelin.CySolid.Solid block = new Brivelin.CySolid.Solid();
				block.Sweep(bottom, new Vector3(0.0, 0.0, depth), materialId, materialId, materialId);
				if (panel == null)
					panel = block;
				else
					panel.Union(block);
			}
			return panel ?? new Brivelin.CySolid.Solid();
		}
	}
}
