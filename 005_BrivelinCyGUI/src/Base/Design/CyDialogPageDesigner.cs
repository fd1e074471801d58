using System;
using System.ComponentModel;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using Brivelin.PrilaZo;

namespace Brivelin.CyGUI.Base.Design
{
  /// <summary>
  /// Designer for a single CyDialogPage: locks it in place, draws a dashed border and hides
  /// unsupported properties.
  /// </summary>
  public class CyDialogPageDesigner : ParentControlDesigner
  {
    private CyDialogPage designTimeDisplay;
    private Pen fencePen;

    public CyDialogPageDesigner() : base()
    {
      fencePen = new Pen(SystemBrushes.ControlDarkDark, (float)1.5);
      fencePen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash;
    }

    protected override void Dispose(bool disposing)
    {
      if (disposing && fencePen != null)
      {
        fencePen.Dispose();
        fencePen = null;
      }
      base.Dispose(disposing);
    }

    public override SelectionRules SelectionRules
    {
      get
      {
        // Locked keeps the page from being moved or resized in the designer; its position comes
        // from the owning list.
        return SelectionRules.Visible | SelectionRules.Locked;
      }
    }

    public override ICollection AssociatedComponents
    {
      get
      {
        return designTimeDisplay.Controls;
      }
    }

    public override void Initialize(IComponent component)
    {
      // base.Initialize runs before the null and type checks, so a null component fails in the
      // base first.
      base.Initialize (component);
      if (component == null)
      {
        throw new CyUtil.BaseArgumentNullException("component");
      }

      if (!(component is CyDialogPage))
      {
        throw new CyUtil.BaseArgumentException("CyDialogPageDesigner can only be used with a " + typeof(CyDialogPage).FullName + " Name=" + component.GetType().FullName, "component");
      }

      designTimeDisplay = (CyDialogPage)component;
    }

    protected override void OnPaintAdornments(PaintEventArgs pe)
    {
      base.OnPaintAdornments (pe);
      // The dashed border is inset by 1 pixel on each side so the 1.5-pixel pen stays inside the
      // page.
      pe.Graphics.DrawRectangle(fencePen, 1, 1, designTimeDisplay.Width - 2, designTimeDisplay.Height - 2);
    }

    /// <summary>
    /// Raises a change on the AddNode property with old and new values so the designer records it.
    /// </summary>
    internal void RaiseOnAddNode(bool old, bool _new)
    {
      RaiseComponentChanging(TypeDescriptor.GetProperties(typeof(CyDialogPage))["AddNode"]);
      RaiseComponentChanged(TypeDescriptor.GetProperties(typeof(CyDialogPage))["AddNode"], old, _new);
    }

		protected override void PostFilterProperties(IDictionary properties)
		{
			base.PostFilterProperties (properties);

			string[] properties2Remove = new string[] {
        "AccessibleDescription", // This is unsupported and un-used in Brivelin GUI.
        "AccessibleName", // This is unsupported and un-used in Brivelin GUI.
        "Anchor", // This is unsupported and un-used in Brivelin GUI.
        "AutoScroll", // This is unsupported and un-used in Brivelin GUI.
        "AutoScrollMargin", // This is unsupported and un-used in Brivelin GUI.
        "AutoScrollMinSize", // This is unsupported and un-used in Brivelin GUI.
        "Dock", // This is unsupported and un-used in Brivelin GUI.
        "ImeMode", // This is unsupported and un-used in Brivelin GUI.
        "RightToLeft", // This is unsupported and un-used in Brivelin GUI.
        "Visible", // This is unsupported and un-used in Brivelin GUI.
        "TabIndex"};
      foreach (string propertyName2Remove in properties2Remove)
      {
        // Checking Contains first keeps names that are already filtered out from causing trouble.
        if (properties.Contains(propertyName2Remove))
        {
          properties.Remove(propertyName2Remove);
        }
      }
		}
	}
}
