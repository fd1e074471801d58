/*
 * A preview control that paints its client area with the brush of its FillProperties and opens a
 * FillPropertiesDialog when clicked. Assigning FillProperties repaints only when the new value
 * differs from the current one. A click shows the dialog on the same data object and raises
 * PropertiesChanged after OK. The control repaints either way.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;


using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;

namespace Brivelin.CyGUI.Drawing
{
	/// <summary>
	/// PreviewControl that displays/use FillProperties
	/// </summary>
	public class FillPropertiesPreview : Brivelin.CyGUI.Drawing.PropertiesPreview
	{
		#region Constructors
		/// <summary>
		/// Constructor
		/// </summary>
		public FillPropertiesPreview()
		{
			// Painting happens only in OnPaint, into an off-screen buffer, which avoids flicker;
			// ResizeRedraw repaints the whole control after a resize.
			this.SetStyle(ControlStyles.AllPaintingInWmPaint, true );
			this.SetStyle(ControlStyles.UserPaint, true );
			this.SetStyle(ControlStyles.DoubleBuffer, true );
			this.SetStyle(ControlStyles.ResizeRedraw, true );
			this.Click += new EventHandler( OnClick );
		}
		#endregion 
	
		#region Public Member		
		/// <summary>
		/// FillProperties, this control represents.
		/// </summary>
		public FillProperties FillProperties
		{
			get
			{
				if( this.data is FillProperties )
				{				
					return (FillProperties)this.data;
				}
				// Data of another type reads as null.
				return null;				
			}
			set
			{
				if( value != (FillProperties)this.data )
				{
					this.data = value;
					Invalidate();
				}                
			}
		}
        #endregion
		
		#region Public Overridings
		protected override void OnPaint(PaintEventArgs e)
		{
			FillProperties fillProperties = this.data as FillProperties;
			if(fillProperties==null)										// default paint style
			{
				// With no FillProperties, the control shows a fixed diagonal gradient from
				// AliceBlue to YellowGreen.
				using(LinearGradientBrush linGrBrush = new LinearGradientBrush(
					this.ClientRectangle,Color.AliceBlue,Color.YellowGreen, LinearGradientMode.ForwardDiagonal))
				{                                        
					e.Graphics.FillRectangle(linGrBrush, e.ClipRectangle);
				}
			}
			else
			{
				using( Brush brush = fillProperties.CreateBrush( this.ClientRectangle ) )
				{
					// CreateBrush may give null, in which case nothing is filled here.
					if( brush != null )
					{                        						
						e.Graphics.FillRectangle( brush, e.ClipRectangle );
					}
				}
			}
			base.OnPaint (e);
		}

		#endregion

		#region Event Handler
		private void OnClick(Object sender, EventArgs e)
		{												
			FillPropertiesDialog dialog = new FillPropertiesDialog();
			
			// The dialog works on this control's own data object, so OK is followed by
			// PropertiesChanged carrying that same object.
			if( dialog.ShowDialog( this, this.data ) == DialogResult.OK)
			{               									
				OnPropertiesChanged( new PropertiesPreviewEventArgs(this.data) );
			}						
			dialog.Dispose();
			this.Invalidate();
		}
		#endregion
	}
}
