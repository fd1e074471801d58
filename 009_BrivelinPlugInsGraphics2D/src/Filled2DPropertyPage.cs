/*
 * Property page for filled 2D objects: it edits line and fill settings plus width, height and
 * angle, and shows a preview of the shape. OnInitDialogPage hands the line and fill property
 * objects of Data to the two preview controls, runs the base initialization, and then enables or
 * disables controls by the parent object's kind and by WithScaling. UpdateDialogData copies width,
 * height and angle between Data and the numeric editors in either direction. Every edit reports
 * through OnNonVisualParamChanged. Line and fill edits also repaint the preview panel, which fills
 * and then outlines a sample shape chosen by Filled2DType.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.ComponentModel;
using System.Windows.Forms;

using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.CyGUI.Drawing;

using Brivelin.CyCore;
using Brivelin.CyCore.Graphics2D;
using UN=Brivelin.CyCore.CyStrTab;

namespace Brivelin.PlugIns.Graphics2D
{
	/// <summary>
	/// User page for objects which are switchable filled or unfilled.
	/// </summary>
	public class Filled2DPropertyPage : CyUserDialogPage
	{
		public Filled2DPropertyPage()
		{
		    InitializeComponent();

			// edits reach the data (Changed), so OK writes them back, as the point page's colour does
			this.fillProps.PropertiesChanged += new PropertiesChangedEventHandler(this.OnFillParamChanged);
			this.lineProps.PropertiesChanged += new PropertiesChangedEventHandler(this.OnLineParamChanged);
			// Size edits only mark the page changed; they do not repaint the preview.
			this.sizeWidth.ValueChanged += new EventHandler(this.OnNonVisualParamChanged);
			this.sizeHeight.ValueChanged += new EventHandler(this.OnNonVisualParamChanged);
			this.sizeAngle.ValueChanged += new EventHandler(this.OnNonVisualParamChanged);
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// When Data is not a Filled2DProperties, the preview controls keep whatever they held and
		/// no control is enabled or disabled here.
		/// </summary>
		protected override void OnInitDialogPage(object sender, CyInitDialogEventArgs e)
		{
			Filled2DProperties filled2DProperties = Data as Filled2DProperties;
			if (filled2DProperties != null)
			{
				lineProps.LineProperties = filled2DProperties.LineProps;
				fillProps.FillProperties = filled2DProperties.FillProps;
			}

			base.OnInitDialogPage(sender, e);

			// Get data from object parameters.
			if (filled2DProperties != null)
			{
				BaseArc baseArc = (filled2DProperties.Parent as BaseArc);
				BaseCircle baseCircle = (filled2DProperties.Parent as BaseCircle);
				BasePoly basePoly = (filled2DProperties.Parent as BasePoly);

				// Disable fill properties if poly is unclosed.
				fillProps.Enabled = (basePoly == null || basePoly.Polygon.Closed);
				fillLabel.Enabled = (basePoly == null || basePoly.Polygon.Closed);

				// Disable for circle and arc.
				sizeAngle.Enabled = (baseArc == null && baseCircle == null);
				angleLabel.Enabled = (baseArc == null && baseCircle == null);
				// Height is disabled only for circles, while the angle is disabled for both
				// circles and arcs.
				sizeHeight.Enabled = (baseCircle == null);
				heightLabel.Enabled = (baseCircle == null);

				// Without scaling, every size editor and both style controls are disabled, but the
				// labels keep the state set above.
				if (!filled2DProperties.WithScaling)
				{
					sizeWidth.Enabled = false;
					sizeHeight.Enabled = false;
					sizeAngle.Enabled = false;
					fillProps.Enabled = false;
					lineProps.Enabled = false;
				}
			}
		}

		protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
		{
			// The flag stops a transfer from starting while another is running, such as when
			// setting an editor's Value raises ValueChanged.
			if (updatingDialogData == true)
				return UpdateDialogDataResult.NoOperation;

			Filled2DProperties filled2DProperties = this.Data as Filled2DProperties;
			// Returns before setting the flag, so a wrong data type never leaves the page locked.
			if (filled2DProperties == null)
				return UpdateDialogDataResult.DataTypeInvalid;

			updatingDialogData = true;

			UpdateDialogDataResult result;

			// Upload data from object to dialog.
			if (updateDialogData == false)
			{
				sizeWidth.Value = filled2DProperties.Width;
				sizeHeight.Value = filled2DProperties.Height;
				sizeAngle.Value = filled2DProperties.Angle;

				result = UpdateDialogDataResult.DialogUpdated;
			}
			// Download data to object.
			else
			{
				filled2DProperties.Width = sizeWidth.Value;
				filled2DProperties.Height = sizeHeight.Value;
				filled2DProperties.Angle = sizeAngle.Value;

				result = UpdateDialogDataResult.DataValidated;
			}

			updatingDialogData = false;

			return result;
		}

		void OnFillParamChanged(object sender, PropertiesPreviewEventArgs pe)
		{
			// Set Dirty-Flag on dialog.
			OnNonVisualParamChanged(sender, pe);

			// Update preview.
			drawingPreview.Invalidate();
		}

		/// <summary>
		/// Same as the fill handler: marks the page changed, then repaints the preview.
		/// </summary>
		void OnLineParamChanged(object sender, PropertiesPreviewEventArgs pe)
		{
			// Set Dirty-Flag on dialog.
			OnNonVisualParamChanged(sender, pe);

			// Update preview.
			drawingPreview.Invalidate();
		}

		/// <summary>
		/// This is linked to drawingPreview's paint event.
		/// </summary>
		void OnWindowPaint(object sender, PaintEventArgs pe)
		{
			// Nothing is drawn unless Data is a Filled2DProperties.
			Filled2DProperties filled2DProperties = (this.Data as Filled2DProperties);
			if (filled2DProperties == null)
				return;

			Graphics graphics = pe.Graphics;
			// All shapes are drawn relative to the panel's client area so the preview scales with
			// the panel.
			RectangleF clientRect = drawingPreview.ClientRectangle;
			Brush brush = null;

			// Visible fill styles get a brush built for the client rectangle, so gradients and
			// custom hatches fit the preview; the invisible style gets no brush and no fill.
			if (fillProps.FillProperties.FillStyle == FillStyle.Empty)
				brush = fillProps.FillProperties.CreateBrush();
			else
				brush = fillProps.FillProperties.CreateBrush(Rectangle.Ceiling(clientRect));

			// A null brush skips the fill, and the outline is still drawn below.
			if (brush != null)
			{
				using (brush)
				{
					switch (filled2DProperties.Filled2DType)
					{
						case Filled2DType.Rect:
							// Fills are inset 11 pixels and outlines 10, so each fill sits one
							// pixel inside its outline. For example, a 100x80 panel gives a fill
							// at (11,11) of 78x58 and an outline at (10,10) of 80x60.
							graphics.FillRectangle(brush, clientRect.Left + 11, clientRect.Top + 11, clientRect.Width - 22, clientRect.Height - 22);
							break;
						case Filled2DType.Poly:
						{
							// Create a stepped shape which reaches from left to right but is not close to the border.
							int vcx = (int)clientRect.Left;
							int vcy = (int)clientRect.Top;
							int height = (int)clientRect.Height;
							int width = (int)clientRect.Width;
							Point[] polyPoints = new Point[6];
							polyPoints[0] = new Point(vcx + 11			, vcy + 11);				// Upper left.
							polyPoints[1] = new Point(vcx + 11			, vcy + height - 11);		// Lower left.
							// The inner points are shifted one pixel up and left to match the
							// outline's vertices at width/2 and height/2.
							polyPoints[2] = new Point(vcx + width / 2 - 1, vcy + height - 11);		// Lower middle.
							polyPoints[3] = new Point(vcx + width / 2 - 1, vcy + height / 2 - 1);	// Middle.
							polyPoints[4] = new Point(vcx + width - 11	, vcy + height / 2 - 1);	// Middle right.
							polyPoints[5] = new Point(vcx + width - 11	, vcy + 11);				// Upper right.
							graphics.FillPolygon(brush, polyPoints);
							break;
						}
						case Filled2DType.Circle:
						{
							// The diameter comes from the shorter side, e.g. a 120x80 panel gives
							// 80-22 = 58, centred at (60,40).
							int diameter = (int)clientRect.Width - 22;
							if (clientRect.Height < clientRect.Width)
								diameter = (int)clientRect.Height - 22;
							Point vc = new Point((int)clientRect.Left + (int)clientRect.Width / 2, (int)clientRect.Top + (int)clientRect.Height / 2);
							graphics.FillEllipse(brush, vc.X - diameter / 2, vc.Y - diameter / 2, diameter, diameter);
							break;
						}
						case Filled2DType.Ellipse:
							graphics.FillEllipse(brush, clientRect.Left + 11, clientRect.Top + 11, clientRect.Width - 22, clientRect.Height - 22);
							break;
						case Filled2DType.Arc:
							// GDI+ measures the start angle of 45 and the sweep of 145 degrees
							// clockwise from the x axis.
							graphics.FillPie(brush, clientRect.Left + 11, clientRect.Top + 11, clientRect.Width - 22, clientRect.Height - 22, 45, 145);
							break;
						case Filled2DType.None:
							break;
					}
				}
			}

			// The outline is drawn only while the active view map is a ViewMap2D, and by then the
			// fill is already painted.
			if (Brivelin.CyCore.Application.ActiveViewMap as ViewMap2D==null)
			{
				return;
			}
			Pen pen = null;
			// DIN line styles get a custom dash pattern built from the line style table, scaled by
			// a ratio of 10 and the line width. If the table has no entry, the pen stays null and
			// no outline is drawn.
			if (lineProps.LineProperties.LineStyle == LineStyle.DIN_128_21)
			{
				GDILineStyle gDILineStyle = DrawUtil.LineStyleTable.GetGDILineStyle(lineProps.LineProperties.PenStyle);
				if (gDILineStyle != null)
				{
					pen = new Pen(lineProps.LineProperties.LineColor);
					if (pen != null)
					{
						pen.DashStyle = DashStyle.Custom;
						pen.Width = lineProps.LineProperties.SetGraphicsUnitWidth(pe.Graphics);
						float sizeRatio = 10f;
						pen.DashPattern = gDILineStyle.LineElement.ComputeDINLinePattern(sizeRatio, lineProps.LineProperties.Width);
					}
				}
			}
			else
			{
				// Every other line style takes its pen straight from the line properties.
				pen = lineProps.LineProperties.CreatePen(graphics);
			}
			if (pen == null)
			{
				return;
			}
			using (pen)
			{
				switch (filled2DProperties.Filled2DType)
				{
					case Filled2DType.Rect:
						graphics.DrawRectangle(pen, clientRect.Left + 10, clientRect.Top + 10, clientRect.Width - 20, clientRect.Height - 20);
						break;
					case Filled2DType.Poly:
					{
						int vcx = (int)clientRect.Left;
						int vcy = (int)clientRect.Top;
						int height = (int)clientRect.Height;
						int width = (int)clientRect.Width;
						Point[] polyPoints = new Point[6];
						polyPoints[0] = new Point(vcx + 10, vcy + 10);				// Upper left.
						polyPoints[1] = new Point(vcx + 10, vcy + height - 10);		// Lower left.
						polyPoints[2] = new Point(vcx + width / 2, vcy + height - 10);		// Lower middle.
						polyPoints[3] = new Point(vcx + width / 2, vcy + height / 2);	// Middle.
						polyPoints[4] = new Point(vcx + width - 10		, vcy + height / 2);// Middle right.
						polyPoints[5] = new Point(vcx + width - 10		, vcy + 10);		// Upper right.
						graphics.DrawPolygon(pen, polyPoints);
						break;
					}
					case Filled2DType.Circle:
					{
						int diameter = (int)clientRect.Width - 20;
						if (clientRect.Height < clientRect.Width)
							diameter = (int)clientRect.Height - 20;
						Point vc = new Point((int)clientRect.Left + (int)clientRect.Width / 2, (int)clientRect.Top + (int)clientRect.Height / 2);
						graphics.DrawEllipse(pen, vc.X - diameter / 2, vc.Y - diameter / 2, diameter, diameter);
						break;
					}
					case Filled2DType.Ellipse:
						graphics.DrawEllipse(pen, clientRect.Left + 10, clientRect.Top + 10, clientRect.Width - 20, clientRect.Height - 20);
						break;
					case Filled2DType.Arc:
						graphics.DrawPie(pen, clientRect.Left + 10, clientRect.Top + 10, clientRect.Width - 20, clientRect.Height - 20, 45, 145);
						break;
					case Filled2DType.None:
						break;
				}
			}
		}

		/// <summary>
		/// Lays out the two group boxes. Names and resource keys come from the UN string table, the
		/// preview's Paint event is wired to OnWindowPaint here, and each numeric editor starts at
		/// 1.
		/// </summary>
		private void InitializeComponent()
		{
			ComponentResourceManager resources = new ComponentResourceManager(typeof(Filled2DPropertyPage));
			this.groupBoxSettings = new GroupBox();
			this.drawingPreview = new Panel();
			this.fillProps = new FillPropertiesPreview();
			this.lineProps = new LinePropertiesPreview();
			this.fillLabel = new Label();
			this.lineLabel = new Label();
			this.groupBoxSize = new GroupBox();
			this.angleLabel = new Label();
			this.sizeAngle = new NumericEditor();
			this.heightLabel = new Label();
			this.sizeHeight = new NumericEditor();
			this.sizeWidth = new NumericEditor();
			this.widthLabel = new Label();
			this.groupBoxSettings.SuspendLayout();
			this.groupBoxSize.SuspendLayout();
			((ISupportInitialize)(this.sizeAngle)).BeginInit();
			((ISupportInitialize)(this.sizeHeight)).BeginInit();
			((ISupportInitialize)(this.sizeWidth)).BeginInit();
			((ISupportInitialize)(this)).BeginInit();
			this.SuspendLayout();
			// 
			// groupBoxSettings
			// 
			this.groupBoxSettings.Controls.Add(this.drawingPreview);
			this.groupBoxSettings.Controls.Add(this.fillProps);
			this.groupBoxSettings.Controls.Add(this.lineProps);
			this.groupBoxSettings.Controls.Add(this.fillLabel);
			this.groupBoxSettings.Controls.Add(this.lineLabel);
			resources.ApplyResources(this.groupBoxSettings, UN.L("133"));
			this.groupBoxSettings.Name = UN.L("133");
			this.groupBoxSettings.TabStop = false;
			// 
			// drawingPreview
			// 
			this.drawingPreview.BackColor = System.Drawing.Color.White;
			this.drawingPreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			resources.ApplyResources(this.drawingPreview, UN.L("163"));
			this.drawingPreview.Name = UN.L("163");
			this.drawingPreview.Paint += new System.Windows.Forms.PaintEventHandler(this.OnWindowPaint);
			// 
			// fillProps
			// 
			this.fillProps.Cursor = System.Windows.Forms.Cursors.Hand;
			this.fillProps.FillProperties = null;
			resources.ApplyResources(this.fillProps, UN.L("189"));
			this.fillProps.Name = UN.L("189");
			// 
			// lineProps
			// 
			this.lineProps.Cursor = System.Windows.Forms.Cursors.Hand;
			resources.ApplyResources(this.lineProps, UN.L("219"));
			this.lineProps.Name = UN.L("219");
			// 
			// fillLabel
			// 
			resources.ApplyResources(this.fillLabel, UN.L("249"));
			this.fillLabel.Name = UN.L("249");
			// 
			// lineLabel
			// 
			resources.ApplyResources(this.lineLabel, UN.L("276"));
			this.lineLabel.Name = UN.L("276");
			// 
			// groupBoxSize
			// 
			this.groupBoxSize.Controls.Add(this.angleLabel);
			this.groupBoxSize.Controls.Add(this.sizeAngle);
			this.groupBoxSize.Controls.Add(this.heightLabel);
			this.groupBoxSize.Controls.Add(this.sizeHeight);
			this.groupBoxSize.Controls.Add(this.sizeWidth);
			this.groupBoxSize.Controls.Add(this.widthLabel);
			resources.ApplyResources(this.groupBoxSize, UN.L("295"));
			this.groupBoxSize.Name = UN.L("295");
			this.groupBoxSize.TabStop = false;
			// 
			// angleLabel
			// 
			resources.ApplyResources(this.angleLabel, UN.L("321"));
			this.angleLabel.Name = UN.L("321");
			// 
			// sizeAngle
			// 
			this.sizeAngle.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(this.sizeAngle, UN.L("338"));
			this.sizeAngle.MaxValue = 6.283185307179586D;
			this.sizeAngle.MinValue = -6.283185307179586D;
			this.sizeAngle.Name = UN.L("338");
			this.sizeAngle.Value = 1D;
			this.sizeAngle.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Angle;
			// 
			// heightLabel
			// 
			resources.ApplyResources(this.heightLabel, UN.L("355"));
			this.heightLabel.Name = UN.L("355");
			// 
			// sizeHeight
			// 
			this.sizeHeight.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(this.sizeHeight, UN.L("374"));
			this.sizeHeight.Name = UN.L("374");
			this.sizeHeight.Value = 1D;
			this.sizeHeight.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
			// 
			// sizeWidth
			// 
			this.sizeWidth.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(this.sizeWidth, UN.L("393"));
			this.sizeWidth.Name = UN.L("393");
			this.sizeWidth.Value = 1D;
			this.sizeWidth.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
			// 
			// widthLabel
			// 
			resources.ApplyResources(this.widthLabel, UN.L("410"));
			this.widthLabel.Name = UN.L("410");
			// 
			// Filled2DPropertyPage
			// 
			this.Controls.Add(this.groupBoxSize);
			this.Controls.Add(this.groupBoxSettings);
			this.Name = UN.L("427");
			resources.ApplyResources(this, UN.L("468"));
			this.groupBoxSettings.ResumeLayout(false);
			this.groupBoxSize.ResumeLayout(false);
			this.groupBoxSize.PerformLayout();
			((ISupportInitialize)(this.sizeAngle)).EndInit();
			((ISupportInitialize)(this.sizeHeight)).EndInit();
			((ISupportInitialize)(this.sizeWidth)).EndInit();
			((ISupportInitialize)(this)).EndInit();
			this.ResumeLayout(false);

		}

		private GroupBox groupBoxSettings;
		private Panel drawingPreview;
		/// <summary>
		/// These two controls hold the line and fill property objects that the preview paints with.
		/// </summary>
		private FillPropertiesPreview fillProps;
		private LinePropertiesPreview lineProps;
		private Label fillLabel;
		private Label lineLabel;
		private GroupBox groupBoxSize;
		private Label angleLabel;
		private NumericEditor sizeAngle;
		private Label heightLabel;
		private NumericEditor sizeHeight;
		private NumericEditor sizeWidth;
		private Label widthLabel;

		/// <summary>
		/// Only disposed in Dispose; InitializeComponent never assigns it.
		/// </summary>
		private Container components;
	}
}
