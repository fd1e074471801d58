/*
 * Static entry points for section commands. They can start the straight-section tool on a view,
 * show the registered section properties dialog, or start the offset-section tool. Both tool
 * starters first abort every running tool on the view's document.
 */
namespace Brivelin.CyCore.Sections
{
	using A;
	using Brivelin.CyCore;
	using Brivelin.CyCore.Cursors;
	using Brivelin.CyCore.Text;
	using Brivelin.CyCore.Tools;
	using Brivelin.CyGUI.Base;
	using Brivelin.CyMath;
	using Brivelin.CyMath.Collections;
	using Brivelin.CyMath.Geo2D;
	using Brivelin.CyMath.Geo3D;
	using Brivelin.PrilaZo;
	using ResourceHelper = Brivelin.CyCore.ResourceHelper;


	public sealed class Sections
	{
		#region constructor/destructor
		/// <summary>
		/// The private constructor means this class is never instantiated; it only groups static
		/// calls.
		/// </summary>
		private Sections()
		{
		}
		#endregion


		public static void StartStraightSectionTool(IView startView)
		{
			startView.Document.ToolStack.AbortAllTools();

			// Three picks in ThreePoints rectangle mode. A null cursor makes the tool create its
			// default cursor.
			Tool tool = new ToolStraightSection(startView.ViewMap,
												startView.Document,
												startView.ActiveFoil,
												ResourceHelper.GetString(UA.L(16104)),
												null, //Cursor
												Brivelin.CyCore.Tools.Tool.ExclusiveMode.Exclusive,
												3, //Points
												Brivelin.CyCore.Tools.ToolRectangle.RectType.ThreePoints);
			startView.Document.ToolStack.Push(tool, true);
		}

		public static void ShowSectionDialog(System.Windows.Forms.IWin32Window owner)
		{
			SectionProperties data = Application.BaseProps.FindBaseProperties(typeof(BSection), 0, typeof(SectionProperties)) as SectionProperties;
			// Nothing is shown when no SectionProperties is registered for BSection subtype 0.
			if (data != null)
			{
				System.Windows.Forms.DialogResult res = data.ShowDialog(owner);
			}
		}


		public static void StartOffsetSectionTool(IView startView)
		{
			startView.Document.ToolStack.AbortAllTools();
		}
	}
}
