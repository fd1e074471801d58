using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.ComponentModel.Design;


namespace Brivelin.CyGUI.Controls.Design
{
  /// <summary>
  /// Editor für die Spalten der ControlListView.
  /// </summary>
	internal class CLVColumnCollectionEditor : CollectionEditor
	{
    /// <summary>
    /// Kept per editor instance and only increased, so numbers used earlier in a session are not
    /// handed out again.
    /// </summary>
    private int Suff = 1;

    /// <summary>
    /// Constructor.
    /// </summary>
    /// <param name="type">Type</param>
		public CLVColumnCollectionEditor(Type type) : base(type)
		{
		}

    /// <summary>
    /// EditValue-Methode.
    /// </summary>
    /// <param name="context">ITypeDescriptorContext</param>
    /// <param name="isp">IServiceProvider</param>
    /// <param name="value">Wert</param>
    /// <returns>EditValue</returns>
    public override object EditValue(ITypeDescriptorContext context, IServiceProvider isp, object value)
    {
      // The instance is captured before editing; a different owner type yields null and skips the
      // refresh.
      ControlListView.ControlListView clv = context.Instance as ControlListView.ControlListView;
      object ret = base.EditValue(context, isp, value);
      if (null != clv)
      {
        // Repaints the list so column changes made in the editor show at once.
        clv.Refresh();
      }
      return ret;
    }

    /// <summary>
    /// CreateInstance-Methode.
    /// </summary>
    /// <param name="itemType">Zu erzeugender Typ der Collection.</param>
    /// <returns>Das erzeugte Objekt.</returns>
    protected override object CreateInstance(Type itemType)
    {
      object[] objs;
      string nextName;

      // Tries Column1, Column2 and so on until GetItems finds no item for the name.
      do
      {
        nextName = "Column" + Suff.ToString();
        objs = GetItems(nextName);
        // Incremented even on the free name, so the next call starts one past it.
        Suff++;
      } while (objs.Length != 0);
      object ret = base.CreateInstance (itemType);
      ControlListView.CLVColumn cr = ret as ControlListView.CLVColumn;
      // Items that are not CLVColumn keep the name the base instance creation gave them.
      if (cr != null)
      {
        cr.Name = nextName;
      }
      return ret;
    }
	}
}
