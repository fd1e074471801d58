/*
 * A panel that fills its client area with a linear gradient from ForeColor to BackColor unless
 * GradientMode is None. Changing the mode or the angle, or resizing, invalidates the control.
 * OnPaintBackground then builds a brush for the current rectangle. The angle is used only in
 * GradientAngle mode.
 */
namespace Brivelin.CyGUI.Controls
{
  using System.ComponentModel;
  using System.Drawing;
  using System.Drawing.Drawing2D;
  using System.Windows.Forms;

  public class CyPanel : Panel
  {
    #region Fields (2)

    private float angle = 0f;
    private PanelGradientMode gradMode = PanelGradientMode.None;

    #endregion Fields 

    #region Constructors (1)

    public CyPanel()
    {
    }

    #endregion Constructors

    #region Enums (1)
	
    /// <summary>
    /// None and GradientAngle take 4 and 5 to stay clear of LinearGradientMode's values 0 to 3.
    /// That lets every other member be cast straight to LinearGradientMode.
    /// </summary>
    public enum PanelGradientMode
    {
      None = 4,
      GradientAngle = 5,
      BackwardDiagonal = LinearGradientMode.BackwardDiagonal,
      ForwardDiagonal = LinearGradientMode.ForwardDiagonal,
      Horizontal = LinearGradientMode.Horizontal,
      Vertical = LinearGradientMode.Vertical,
    }

    #endregion Enums

    #region Properties (2) 

    [Category("Appearance")]
    [DefaultValue(PanelGradientMode.None)]
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
    [Browsable(true)]
    [Description("The PanelGradientMode to draw this control with.")]
    public PanelGradientMode GradientMode
    {
      set
      {
        gradMode = value;
        this.Invalidate();
      }

      get
      {
        return gradMode;
      }
    }
    
    [Category("Appearance")]
    [DefaultValue(0f)]
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
    [Browsable(true)]
    [Description("The angle for GradientMode 'GradientAngle'.")]
    public float GradientAngle
    {
      set
      {
        angle = value;
        this.Invalidate();
      }
      
      get
      {
        return angle;
      }
    }

    #endregion Properties 

    #region Overrides (2) 

    protected override void OnPaintBackground( PaintEventArgs pevent )
    {
        // The base call paints BackColor first, and the gradient is drawn over it.
        base.OnPaintBackground( pevent );

        if ( gradMode == PanelGradientMode.None )
            return;

        // LinearGradientBrush throws for a rectangle of zero width or height, as when the panel is
        // collapsed.
        if ( this.ClientRectangle.Height == 0 || this.ClientRectangle.Width == 0 )
            return;
        
        using( Brush b = getGradientBrush() )
        {
            pevent.Graphics.FillRectangle( b, this.ClientRectangle);
        }
    }

    protected override void OnResize( System.EventArgs e )
    {
        base.OnResize( e );
        // The gradient stretches over the whole rectangle, so a resize needs a full repaint, not
        // just the newly exposed strip.
        this.Invalidate();
    }

    #endregion Overrides 

    #region Methods (1) 

    private Brush getGradientBrush()
    {
        if (gradMode == PanelGradientMode.None)
            return null;

        // The angle is in degrees, measured clockwise from the x axis; passing true lets it scale
        // with the rectangle's shape.
        if (gradMode == PanelGradientMode.GradientAngle)
            return new LinearGradientBrush(this.ClientRectangle, this.ForeColor, this.BackColor, angle, true);

        // For example, Vertical passes through unchanged as LinearGradientMode.Vertical.
        return new LinearGradientBrush(this.ClientRectangle, this.ForeColor, this.BackColor, (LinearGradientMode)gradMode);
    }
    #endregion Methods 
  }
}
