using Brivelin.CyCore;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.OpeningConstruction;

namespace Brivelin.CyAEC.Controls.OpeningConstruction
{
	/// <summary>
	/// One bar of the arrangement in the bar editor's view document, selectable as the editor's
	/// quad element.
	/// </summary>
	public class BarViewContainer : MQuadElement
	{
		public BarViewContainer(Document doc, BarBase bar) : base(doc, bar)
		{
		}

		public BarViewContainer(BarViewContainer source) : base(source)
		{
			BarEditor = source.BarEditor;
		}

		/// <summary>The editor showing this bar.</summary>
		public BarEditorControl BarEditor { get; set; }

		public override object Clone()
		{
			BarViewContainer temp = new BarViewContainer(this);
			temp.objectGuid = System.Guid.NewGuid();
			return temp;
		}

		public override object CloneUndo()
		{
			return new BarViewContainer(this);
		}
	}
}
