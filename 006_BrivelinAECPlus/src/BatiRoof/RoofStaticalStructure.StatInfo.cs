namespace Brivelin.AECPlus.BatiRoof
{
	using Brivelin.CyMath;
	using Brivelin.CyAEC.Elements.Roof;
	using Brivelin.AECPlus.Elements.Beams;

	public partial class RoofStaticalStructure
	{
		/// <summary>
		/// Tag of a purlin axis: its kind and height index, the purlin template giving the cross
		/// section, the beam's global placement and the purlin made for it.
		/// </summary>
		public class PurlinStatInfo
		{
			public int axisType;
			public bool withHeight;
			public int height;
			public TemplatePurlin assembly;
			public Matrix34 beamGlobalMatrix;
			public BeamPurlin currObj;
		}

		/// <summary>
		/// Tag of a merged rafter axis: the hip or rafter it came from and the beam's local placement.
		/// </summary>
		public class DataStatInfo
		{
			public BeamRafter hip;
			public Matrix34 beamLocalMatrix;
		}
	}
}
