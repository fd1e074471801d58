/*
 * Event data that wraps one BFoil, passed in at construction and read back through Foil.
 */
namespace Brivelin.CyCore
{
	public class FoilEventArgs : System.EventArgs
	{
		private Brivelin.CyCore.BFoil foil;

		public FoilEventArgs(Brivelin.CyCore.BFoil foil)
		{
			this.foil = foil;
		}

		public Brivelin.CyCore.BFoil Foil
		{
			get
			{
				return this.foil;
			}
		}
	}
}
