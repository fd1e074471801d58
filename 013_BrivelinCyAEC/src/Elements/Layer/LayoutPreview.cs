/*
 * A Windows Forms 2D view control that draws a layout's preview objects. It starts with a view box
 * from -1.2 to 1.2 in x and y. Assigning LayoutProperties rebuilds the view only when a different
 * instance is assigned.
 */
using System.Text;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;

using Brivelin.PrilaZo;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.V2D;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;

using Brivelin.CyAEC.Collections;
                        
namespace Brivelin.CyAEC.Elements.Layer
{
  /// <summary>
  /// Summary description for LayoutPreview.
  /// </summary>
  public class LayoutPreview : Brivelin.CyCore.V2D.View2DControl
  {
    private System.ComponentModel.IContainer components;
    #region Construction/Finalization

    public LayoutPreview()
      :base(new BBox3(new Brivelin.CyMath.Vector3(-1.2, -1.2, 0.0), 
        new Brivelin.CyMath.Vector3(1.2, 1.2, 0.0)))
    {
      // This call is required by the Windows.Forms Designer.
      InitializeComponent();
    }

    protected override void Dispose( bool disposing )
    {
      if (disposing)
      {
        if (components != null) 
        {
          components.Dispose();
        }
      }
      base.Dispose( disposing );
    }

    #endregion

    private BaseLayoutProperties layoutProps = null;
    public BaseLayoutProperties LayoutProperties
    {
      set 
      { 
        // Assigning the same instance again does not redraw; call Rebuild after changing that
        // instance in place.
        if (layoutProps!=value)
        {
          layoutProps = value;
          Rebuild();
        }
      }
    }

    public void Rebuild()
    {
      // The view is emptied first, so a null layout leaves a blank view.
      ClearView();

      if(layoutProps == null)
        return;

      // The layout supplies its own 2D objects.
      V2DObjectList to2D = layoutProps.GetPreviewV2DObjects();

      this.Add(to2D, false);

    }

    #region Windows Form Designer generated code
    /// <summary>
    /// Required method for Designer support - do not modify
    /// the contents of this method with the code editor.
    /// </summary>
    private void InitializeComponent()
    {
      System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(LayoutPreview));
      this.AccessibleDescription = resources.GetString("$this.AccessibleDescription");
      this.AccessibleName = resources.GetString("$this.AccessibleName");
      this.AutoScroll = ((bool)(resources.GetObject("$this.AutoScroll")));
      this.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMargin")));
      this.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMinSize")));
      this.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("$this.BackgroundImage")));
      this.Enabled = ((bool)(resources.GetObject("$this.Enabled")));
      this.Font = ((System.Drawing.Font)(resources.GetObject("$this.Font")));
      this.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("$this.ImeMode")));
      this.Location = ((System.Drawing.Point)(resources.GetObject("$this.Location")));
      this.Name = "LayoutPreview";
      this.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("$this.RightToLeft")));
      this.Size = ((System.Drawing.Size)(resources.GetObject("$this.Size")));
    }
    #endregion
  }
}
