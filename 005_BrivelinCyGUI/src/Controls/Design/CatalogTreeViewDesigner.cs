using System.Collections;
using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace Brivelin.CyGUI.Controls.Design
{
  /// <summary>
  /// Designer for CatalogTreeView, which hides the Text property
  /// </summary>
  public class CatalogTreeViewDesigner : ControlDesigner
  {
    public CatalogTreeViewDesigner()
    {
    }
    
    protected override void PreFilterProperties(IDictionary properties)
    {
      // Removing the entry before calling the base hides Text from the property grid; the base
      // call still runs on the trimmed dictionary.
      properties.Remove("Text");
      base.PreFilterProperties(properties);
    }
  }
}
