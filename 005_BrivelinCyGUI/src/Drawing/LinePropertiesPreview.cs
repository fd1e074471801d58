/*
 * A preview control that draws a sample line across its middle from its LineProperties and opens a
 * LinePropertiesDialog when clicked. OnPaint lays down a gradient background, switches the page
 * unit to millimeters, then takes one of three paths. DIN_128_21 styles get a custom dash pattern
 * from the line style table. CustomTemplate styles are drawn as a deviation polyline in pixels.
 * Every other style uses the pen from CreatePen. Any exception while painting is logged with its
 * stack trace rather than thrown.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.ComponentModel;

using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;

namespace Brivelin.CyGUI.Drawing
{
	/// <summary>
	/// PreviewControl that displays/use LinePorperties
	/// </summary>
	public class LinePropertiesPreview : PropertiesPreview
	{
		#region Constructors
		/// <summary>
		/// Constructor
		/// </summary>
		public LinePropertiesPreview()
		{
			// All painting goes through OnPaint into an off-screen buffer, and a resize repaints
			// the whole control.
			this.SetStyle(ControlStyles.AllPaintingInWmPaint, true );
			this.SetStyle(ControlStyles.UserPaint, true );
			this.SetStyle(ControlStyles.DoubleBuffer, true );
			this.SetStyle(ControlStyles.ResizeRedraw, true );
			this.Click += new EventHandler(OnClick);
		}
		#endregion 
	
		#region Public Member		
		/// <summary>
		/// LineProperties, this control represents.
		/// </summary>
		[Description( "The LineProperties this control represents." )]
		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		[DefaultValue( null)]
		public LineProperties LineProperties
		{
			get
			{
				if( this.data is LineProperties )
				{				
					return (LineProperties)this.data;
				}
				return null;				
			}
			set
			{
				if( value != (LineProperties)this.data )
				{
					this.data = value;
					Invalidate();
				}				
			}
		}
		/// <summary>
		/// True by default, so a click opens the dialog with free samples enabled.
		/// </summary>
		private bool enableFreeSamples = true;
		public bool EnableFreeSamples
		{
			get
			{
				return this.enableFreeSamples;
			}
			set
			{
				this.enableFreeSamples = value;
			}
		}
		#endregion

		#region Public Overridings
		protected override void OnPaint(PaintEventArgs e)
		{
            try
            {                
	            using(LinearGradientBrush linGrBrush = new LinearGradientBrush(
	                this.ClientRectangle,SystemColors.ControlLightLight,SystemColors.Control, LinearGradientMode.ForwardDiagonal))
	            {                                        
		            e.Graphics.FillRectangle(linGrBrush, e.ClipRectangle);
	            }

	            // draw line
	            GraphicsState gdiGraphicsState = e.Graphics.Save();
	            // In millimeters, SetGraphicsUnitWidth returns Width unchanged, so a pen's width
	            // is the stored width in mm.
	            e.Graphics.PageUnit = GraphicsUnit.Millimeter;
	            e.Graphics.PageScale = 1.0f;

	            // convert unit width into millimeters
	            float width = (this.ClientRectangle.Width /e.Graphics.DpiX) * 25.3998f;
	            // Example: a 200 x 40 pixel control at 96 dpi gives about 52.9 mm by 10.6 mm.
	            float height = (this.ClientRectangle.Height /e.Graphics.DpiY) * 25.3998f;

	            LineProperties lineProperties = this.data as LineProperties;

				// With no LineProperties, only the gradient is shown.
				if( lineProperties == null )
				{
                    return;
				}

                if (lineProperties.LineStyle == LineStyle.DIN_128_21)
                {
                    GDILineStyle gdiLineStyle = DrawUtil.LineStyleTable.GetGDILineStyle(lineProperties.PenStyle);
                    if (gdiLineStyle != null)
                    {
                        using (Pen pen = new Pen(lineProperties.LineColor))
                        {
                            pen.DashStyle = DashStyle.Custom;
                            pen.Width = lineProperties.SetGraphicsUnitWidth( e.Graphics);
                            double lineLen = width;
                            // The dash pattern is computed for a line as long as the control is
                            // wide.
                            pen.DashPattern = gdiLineStyle.LineElement.ComputeDINLinePattern( (float)lineLen, lineProperties.Width );

                            // The integer points truncate: a 10.6 mm tall control puts the line at
                            // 5 mm, not 5.3.
                            Point p1 = new Point(0, (int)(0.5 * height));
                            Point p2 = new Point(p1.X + (int)lineLen, p1.Y);

                            e.Graphics.DrawLine(pen, p1, p2);
                        }
                    }
                }
                else if (lineProperties.LineStyle == LineStyle.CustomTemplate)
                {
                    // This branch works in pixels, so the pen width is converted: 0.25 mm at 96
                    // dpi gives about 0.94 pixels.
                    e.Graphics.PageUnit = GraphicsUnit.Pixel;
                    GDIDeviationLineStyle lineStyle = DrawUtil.GdiDeviationLineStyleList.GetGDIDeviationStyle(lineProperties.PenStyle).Clone() as GDIDeviationLineStyle;
                    if (lineStyle != null)
                    {
                        using (Pen pen = new Pen(lineProperties.LineColor))
                        {
                            pen.DashStyle = DashStyle.Solid;
                            pen.Width = lineProperties.SetGraphicsUnitWidth( e.Graphics);

                            // The template is generated at one hundredth of the control's width
                            // and multiplied by 100 below. A 200-pixel control gives a length of
                            // 2, which that scaling maps back to pixels.
                            double len = this.Size.Width * 0.01;
                            double deviation = this.ClientRectangle.Height * 0.5;
                            // Deviation_9 uses 70% of the height as its deviation instead of half,
                            // and it starts 3 pixels from the top instead of at the middle.
                            if (lineProperties.PenStyle == PenStyle.Deviation_9)
                            {
                                deviation = this.ClientRectangle.Height * 0.7;
                            }
                            // The deviation takes the same one-hundredth scale as the length.
                            lineStyle.CalculateScale(deviation * 0.01);
                            Brivelin.PrilaZo.Collections.BaseList<System.Drawing.PointF> points = lineStyle.CreateLinePoints(len);

                            PointF[] scaledPoints = new PointF[points.Count];

                            float startY = this.ClientRectangle.Height * 0.5f;
                            if (lineProperties.PenStyle == PenStyle.Deviation_9)
                            {
                                startY = 3;
                            }
                            // Example: a template point (1, 0.2) on a 40-pixel-high control
                            // becomes (100, 40), with startY at 20.
                            for (int i = 0; i < points.Count; i++)
                            {
                                scaledPoints[i].X = points[i].X * 100;
                                scaledPoints[i].Y = points[i].Y * 100 + startY;
                            }
                            e.Graphics.DrawLines(pen, scaledPoints);

                        }
                    }
                }
                else
                {
                    // Only a null pen is skipped.
                    using (Pen pen = (this.data == null ? new Pen(Color.Black, 1.0f) : ((LineProperties)this.data).CreatePen(e.Graphics)))
                    {
                        // CreatePen returns null for an Empty line style, and the using statement
                        // accepts a null pen.
                        if (pen != null)
                        {
                            e.Graphics.DrawLine(pen, 0.0f, 0.5f * height, width, 0.5f * height);
                        }
                    }
                }                
	            e.Graphics.Restore( gdiGraphicsState );	            
            	
	            base.OnPaint (e);	
            }
			catch( Exception ex)
			{
                Logging.Log( this, ex.StackTrace, LoggingType.Error );
			}
		}
		#endregion

		#region Event Handler
		private void OnClick(Object sender, EventArgs e)
		{					
			LinePropertiesDialog dialog = new LinePropertiesDialog();
			if(enableFreeSamples)
			{
				dialog.EnableFreeSamples();
			}
			// OK raises PropertiesChanged with the same data object, and the control repaints
			// whatever the result.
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
