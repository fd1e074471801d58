namespace Brivelin.AECPlus.BatiRoof
{
	using Brivelin.CyMath;
	using Brivelin.AECPlus.Elements.Beams;

	public partial class RoofStaticalStructure
	{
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
