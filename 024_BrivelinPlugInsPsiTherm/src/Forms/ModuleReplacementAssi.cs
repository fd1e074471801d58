using System.Collections.Generic;
using System.Windows.Forms;
using Brivelin.PlugIns.PsiTherm.Elements;

namespace Brivelin.PlugIns.PsiTherm.Forms
{
	/// <summary>
	/// The module replacement assistant (in no file; written from its callers in PsiThermMainCrtl):
	/// its catalogue of replacements (BB2 number, name and the two reference psi values) is named or
	/// shipped by no file of this version, so it is empty and the main control never opens it.
	/// </summary>
	public class ModuleReplacementAssi : Form
	{
		public class ReplacementEntry
		{
			public int BB2Nr;
			public string Name;
			public double PsiRefDet;
			public double PsiRefErs;
		}

		public class ReplacementList : List<ReplacementEntry>
		{
		}

		private PsiDetailProperties detailProperties;

		/// <summary>The catalogue: empty (see above).</summary>
		public static ReplacementList LoadReplacements()
		{
			return new ReplacementList();
		}

		/// <summary>Takes a copy of the detail's properties, which the chosen entry would change.</summary>
		public void Initialize(PsiDetailProperties props, ReplacementList replacements)
		{
			this.detailProperties = new PsiDetailProperties(props);
		}

		public PsiDetailProperties DetailProperties
		{
			get { return this.detailProperties; }
		}
	}
}
