using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Collections;
using System.ComponentModel.Design;

namespace Brivelin.CyGUI.Base.Design
{
	/// <summary>
	/// A designer for the CyListBar control.
	/// </summary>
	public class CyListBarDesigner : ScrollableControlDesigner
	{
		#region " Constructor/Initialisation "

		/// <summary>
		/// The default constructor.
		/// </summary>
		public CyListBarDesigner() : base()
		{
		}
		#endregion

		#region Methods

		/// <summary>
		/// Gets the <see cref="SelectionRules"/> for this control.
		/// </summary>
		public override SelectionRules SelectionRules
		{
			get
			{
				SelectionRules	nextRule = base.SelectionRules;

				// The result is fixed: visible, moveable and sizeable on every side, whatever the
				// base designer allows.
				return SelectionRules.Visible | 
					SelectionRules.Moveable | 
					SelectionRules.TopSizeable | 
					SelectionRules.BottomSizeable | 
					SelectionRules.LeftSizeable | 
					SelectionRules.RightSizeable;
			}
		}
		
		/// <summary>
		/// Removes the default control properties that are not required for this control.
		/// </summary>
		/// <param name="properties"></param>
		protected override void PreFilterProperties(IDictionary properties)
		{
			// The base filter runs first, so these entries are then removed and hidden from the
			// property grid.
			base.PreFilterProperties (properties);

			properties.Remove("BackColor");
			properties.Remove("BackgroundImage");
			properties.Remove("ContextMenu");
			properties.Remove("ForeColor");
			properties.Remove("ImeMode");
			properties.Remove("Text");
		}
	
		#endregion
	}
}
