using System.Collections;
using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace Brivelin.CyGUI.Controls.Design
{
  /// <summary>
  /// Designer for CatalogListView, which hides the Text property
  /// </summary>
  public class CatalogListViewDesigner : ControlDesigner
  {
    public CatalogListViewDesigner()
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
