using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.ComponentModel;
using Brivelin.CyMath;
using Brivelin.PrilaZo.Collections;

namespace Brivelin.CyGUI.Drawing
{
	/// <summary>
	/// Encapsulates a combo box that can draw LinePen style drop down items for a specific <see cref="PenStyle"/> platform.
	/// </summary>
	[ToolboxItem( true )]
	public class PenStyleComboBox : ComboBox, ISupportInitialize {
		//---------------------------------------------
		// PenStyleComboBox Members
		//---------------------------------------------
		/// <summary>
		/// Default constructor.
		/// </summary>
		public PenStyleComboBox() {
			// Setup combo box
			this.DropDownStyle = ComboBoxStyle.DropDownList;
			// Items are painted by OnDrawItem, so every item shows a preview of its pattern
			// instead of the enum name.
			this.DrawMode = DrawMode.OwnerDrawVariable;

			// Initialize DIN line style tables
			this.m_dinLineStyleTable = DrawUtil.LineStyleTable.Clone() as DINLineStyleTable;
			// Both tables are private copies, so pattern lookups made while drawing never touch
			// the shared DrawUtil instances.
			this.m_deviationLineStyleList = new GDIDeviationLineStyleList( DrawUtil.GdiDeviationLineStyleList );
		}

		//---------------------------------------------
		// PenStyleComboBox Properties
		//---------------------------------------------
		/// <summary>
		/// Specifies the line style to draw in the combo box (i.e. DIN_128_21, DIN_VDE_116, etc).
		/// </summary>
		public LineStyle SetLineStyle {
			// Setting the line style rebuilds the item list through EndInit, so the list always
			// matches the current platform.
			set {
				// Initialize member field
				this.m_lineStyle = value;

				// Re-initialize items
				this.EndInit();

				// Repaint
				this.Refresh();
			}
		}

		/// <summary>
		/// Retrieves the currently selected PenStyle.
		/// </summary>
		[Browsable( false )]
		[Description( "Retrieves the currently selected PenStyle." )]
		[DefaultValue( typeof( PenStyle ), "Solid" )]
		public PenStyle SelectedPenStyle {
			get {
				// With nothing selected this reports Solid, matching the declared default value.
				return (this.SelectedItem == null) ? PenStyle.Solid : (PenStyle)this.SelectedItem;
			}
			set {
				// Assigns only when the value differs, so selecting the current style again raises
				// no selection change.
				if( this.SelectedItem == null || (PenStyle)this.SelectedItem != value ) {
					this.SelectedItem = value;
				}
			}
		}

		/// <summary>
		/// Gets or sets the <see cref="PenStyle"/> that is selected when the items are initialized.
		/// </summary>
		public PenStyle StylePen {
			get {
				return this.m_penStyle;
			}
			set {
				this.m_penStyle = value;
			}
		}

		/// <summary>
		/// Overridden to hide this property from the designer.
		/// </summary>
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public new ObjectCollection Items {
			get {
				return base.Items;
			}
		}

		/// <summary>
		/// Enables or disables displaying the insulation strength line.
		/// </summary>
		public bool BShowInsulationLine {
			set {
                this.m_bShowInsulationLine = value;
			}
		}

		//---------------------------------------------
		// PenStyleComboBox Methods
		//---------------------------------------------
		/// <summary>
		/// Prepares the ComboBox control for initialization.
		/// </summary>
		public void BeginInit() {
		}

		/// <summary>
		/// Called after the BeginInit to ready the control for usage.
		/// </summary>
		public void EndInit() {
			// Clear all items
			this.Items.Clear();

			// Remove styles not valid for selected line style
			var values = Enum.GetValues( typeof( PenStyle ) );
			foreach( var value in values ) {
				int intValue = (int)value;

				bool remove;
				// DIN_128_21 -> only show DIN styles
				if( this.m_lineStyle == LineStyle.DIN_128_21 ) {
					// DIN_128_21 keeps only enum values 11 to 28.
					remove = (intValue <= 10) || (intValue >= 29);

					if( remove ) {
						continue;
					}
				}
				// Custom template -> only show deviation
				if( this.m_lineStyle == LineStyle.CustomTemplate ) {
					// CustomTemplate keeps only values 51 to 69; value 59 is removed as well when
					// the insulation line is turned off.
					remove = (intValue <= 50 || intValue >= 70);

					// Don't show insulation
					if( !this.m_bShowInsulationLine ) {
						remove |= (intValue == 59);
					}

					if( remove ) {
						continue;
					}
				}
				// for all others -> don't show deviation, or custom template, or insulation
				if( this.m_lineStyle != LineStyle.CustomTemplate && this.m_lineStyle != LineStyle.DIN_128_21 ) {
					// Every other platform drops values 10 to 29 and 50 to 70, so it keeps only
					// those outside both ranges.
					remove = (intValue >= 10 && intValue <= 29) || (intValue >= 50 && intValue <= 70);

					if( remove ) {
						continue;
					}
				}

				// Add to items
				int index = this.Items.Add( value );
			}

			// Select item
			this.SelectedItem = this.m_penStyle;
			// When StylePen is not in the filtered list, the selection falls back to the first
			// item; an empty list would throw here.
			if( this.SelectedItem == null ) {
				this.SelectedItem = this.Items[0];
			}
		}

		//---------------------------------------------
		// ComboBox Overrides
		//---------------------------------------------
		// Uses passed width for drawing items, but draws in proper dpi scaled device
		protected override void OnDrawItem( DrawItemEventArgs e ) {
			// Owner draw when needed
			if( e.Index > -1 ) {
				// Fill background according to the item state
				if( (e.State & DrawItemState.Selected) == DrawItemState.Selected )
					e.Graphics.FillRectangle( Brushes.LightSteelBlue, e.Bounds );
				else
					e.Graphics.FillRectangle( Brushes.White, e.Bounds );

				// Set generic values
				LineProperties lineProps = new LineProperties();
				lineProps.LineColor = Color.Black;
				lineProps.LineStyle = LineStyle.Solid;
				// The pen settings are fixed, so the previews differ only in pattern and never in
				// colour or width.
				lineProps.Width = 0.7f;

				lineProps.PenStyle = (PenStyle)this.Items[e.Index];
				if( this.m_lineStyle == LineStyle.DIN_128_21 ) {
					GDILineStyle gdiLS = this.m_dinLineStyleTable.GetGDILineStyle( lineProps.PenStyle );
					if( gdiLS != null ) {
						Rectangle rect = e.Bounds;
						using( Pen pen = new Pen( Color.Black ) ) {
							// Setup and compute line pattern
							pen.DashStyle = System.Drawing.Drawing2D.DashStyle.Custom;
							pen.Width = lineProps.SetGraphicsUnitWidth( e.Graphics );
							// The dash pattern is computed for the control's full width, so one
							// item shows the whole DIN pattern.
							double patternLength = this.Size.Width;
							pen.DashPattern = gdiLS.LineElement.ComputeDINLinePattern( (float)patternLength, lineProps.Width );

							// Draw line
							Point start = new Point( 0, (int)(rect.Top + (float)rect.Height * 0.5) );
							Point end = new Point( start.X + ((int)patternLength), start.Y );
							e.Graphics.DrawLine( pen, start, end );
						}
					}
				}
				else if( this.m_lineStyle == LineStyle.CustomTemplate ) {
					GDIDeviationLineStyle gdiLS = this.m_deviationLineStyleList.GetGDIDeviationStyle( lineProps.PenStyle );
					if( gdiLS != null ) {
						Rectangle rect = e.Bounds;
						using( Pen pen = new Pen( Color.Black ) ) {
							// Setup and compute line pattern
							pen.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid;
							pen.Width = lineProps.SetGraphicsUnitWidth( e.Graphics );
							// Converts the visible width into the pattern length passed to
							// CreateLinePoints, using the same 25.3998 factor as TextData's scaled
							// fonts.
							double patternLength = e.Graphics.VisibleClipBounds.Width / 25.3998;

							var computedPoints = gdiLS.CreateLinePoints( patternLength );
							PointF[] drawPoints = new PointF[computedPoints.Count];

							// Draw line
							float vertOffset = (float)(rect.Top + (float)rect.Height * 0.5);
							// Deviation_9 is drawn from the top of the item and not centred, so
							// its points are offset from rect.Top.
							if( lineProps.PenStyle == PenStyle.Deviation_9 ) {
								vertOffset = rect.Top;
							}

							for( int i = 0; i < computedPoints.Count; i++ ) {
								// Stored values are relative to 100mm AP, scale to 100%
								drawPoints[i].X = computedPoints[i].X * 100.0f;

								// Don't forget to offset verticaly
								drawPoints[i].Y = computedPoints[i].Y * 100.0f + vertOffset;
							}

							// Draw the actual line
							e.Graphics.DrawLines( pen, drawPoints );
						}
					}
				}
				else {
					using( Pen pen = lineProps.CreatePen( e.Graphics ) ) {
						if( pen != null ) {
							e.Graphics.DrawLine( pen, e.Bounds.Left, e.Bounds.Top + ((int)(0.5 * e.Bounds.Height)),
								e.Bounds.Right, e.Bounds.Top + ((int)(0.5 * e.Bounds.Height)) );
						}
					}
				}
			}

			// The base call runs last, after the item has been painted, so DrawItem handlers draw
			// on top of the preview.
			base.OnDrawItem( e );
		}

		//---------------------------------------------
		// PenStyleComboBox Member Fields
		//---------------------------------------------
		private PenStyle m_penStyle;
		/// <summary>
		/// Starts at the enum default; until SetLineStyle is assigned, EndInit filters with the
		/// rule for all other platforms.
		/// </summary>
		private LineStyle m_lineStyle;
		private DINLineStyleTable m_dinLineStyleTable;
		private GDIDeviationLineStyleList m_deviationLineStyleList;
		/// <summary>
		/// Insulation starts visible; the flag only matters under CustomTemplate and takes effect
		/// at the next EndInit.
		/// </summary>
		private bool m_bShowInsulationLine = true;
	}
}
