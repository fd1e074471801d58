/*
 * Paints a sunken 3D frame whose position, chosen by Style, makes either one edge line or a full
 * inner border visible; Style is read on each paint.
 */
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Brivelin.CyGUI.Controls
{
	/// <summary>
	/// Control zur optischen Trennung von anderen Controls.
	/// </summary>
	internal class Separator : Control
	{
		/// <summary>
		/// Mögliche Stile eines Separators.
		/// </summary>
		public enum SeparatorStyles
		{
			Left,
			Right,
			Bottom,
			Top,
			Middle
		}

		/// <summary>
		/// Holds the value exposed by Style; unset, it is Left, the first enum member.
		/// </summary>
		private SeparatorStyles _securityZone;
		/// <summary>
		/// Created in InitializeComponent and disposed in Dispose only when disposing is true.
		/// </summary>
		private Container components;
    /// <summary>
    /// Constructor.
    /// </summary>
    public Separator() : base()
    {
      InitializeComponent();
    }

		/// <summary>
		/// Setzen und Lesen des Stils.
		/// </summary>
		public SeparatorStyles Style {
			get {
				return this._securityZone;
			}
			set {
				this._securityZone = value;
			}
		}

    /// <summary>
    /// Zerstören der Resourcen.
    /// </summary>
    /// <param name="disposing"></param>
    protected override void Dispose( bool disposing )
    {
      if( disposing && this.components != null )
      {
        this.components.Dispose();
      }
      base.Dispose( disposing );
    }
    
    /// <summary>
    /// Zeichnen des Controls
    /// </summary>
    /// <param name="pe">PaintEventArgs</param>
    protected override void OnPaint(PaintEventArgs pe)
    {
      SeparatorStyles ss = this.Style;
      switch(ss)
      {
        case SeparatorStyles.Middle:
          ControlPaint.DrawBorder3D(pe.Graphics, this.ClientRectangle, Border3DStyle.SunkenInner);
          break;

        case SeparatorStyles.Left:
          // An 8-pixel-wide frame from x 0 over the full height; client area beyond x 8 stays
          // unpainted.
          Rectangle r0 = new Rectangle(0, 0, 8, this.ClientRectangle.Height);
          ControlPaint.DrawBorder3D(pe.Graphics, r0, Border3DStyle.Sunken);
          break;

        case SeparatorStyles.Right:
          // The rectangle spans x -6 to 1, so of its border only the part along the control's left
          // edge is visible.
          Rectangle rl = new Rectangle(-6, 0, 8, this.ClientRectangle.Height);
          ControlPaint.DrawBorder3D(pe.Graphics, rl, Border3DStyle.Sunken);
          break;

        case SeparatorStyles.Top:
          // The rectangle spans y -6 to 1, so of its border only the part along the control's top
          // edge is visible.
          Rectangle rn = new Rectangle(0, -6, this.ClientRectangle.Width, 8);
          ControlPaint.DrawBorder3D(pe.Graphics, rn, Border3DStyle.Sunken);
          break;

        case SeparatorStyles.Bottom:
          Rectangle rp = new Rectangle(0, 0, this.ClientRectangle.Width, 8);
          ControlPaint.DrawBorder3D(pe.Graphics, rp, Border3DStyle.Sunken);
          break;
      }
			// Base painting runs after the border, so Paint event handlers draw over it.
			base.OnPaint (pe);
    }

    private void InitializeComponent()
    {
      this.components = new Container();
    }
  }
}
