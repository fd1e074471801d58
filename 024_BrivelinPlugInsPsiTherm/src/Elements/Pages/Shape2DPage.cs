/*
 * Edits a Shape2DProperties object held in Data through three tabs: rectangle, ellipse and
 * double-T. UpdateDialogData(false) copies the data into every tab's editors.
 * UpdateDialogData(true) writes the selected tab's editors back and sets ShapeType from the tab
 * index. It runs on a tab change and when the dialog closes with OK. The updatingDialogData flag
 * keeps these calls from feeding back into each other when a tab switch is made in code.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;

using Infragistics.Win.UltraWinTabControl;

using Brivelin.CyGUI.Controls;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.PlugIns.PsiTherm.Elements.SuperElements;

namespace Brivelin.PlugIns.PsiTherm.Elements.Pages
{
	public partial class Shape2DPage : CyUserDialogPage
	{
		IContainer components;
		/// <summary>
		/// Tab indices 0, 1 and 2 hold the rectangle, ellipse and double-T pages, in the order they
		/// are added in InitializeComponent.
		/// </summary>
		UltraTabControl shapeTabControl;
		UltraTabSharedControlsPage ultraTabPageControl2;
		UltraTabPageControl rectTabPageControl;
		CyGUI.Sketches.SketchStatic rectSketch;
		Label rectLabel2;
		Label rectLabel1;
		NumericEditor rectHeightEditor;
		NumericEditor rectWidthEditor;
		UltraTabPageControl ellipseTabPageControl;
		Label ellipseLabel3;
		NumericEditor ellipseWallThicknessEditor;
		CyGUI.Sketches.SketchStatic ellipseSketch;
		Label ellipseLabel2;
		Label ellipseLabel1;
		NumericEditor ellipseHeightEditor;
		NumericEditor ellipseWidthEditor;
		UltraTabPageControl dblTTabPageControl;
		CyGUI.Sketches.SketchStatic dblTSketch;
		Label dblTLabel4;
		Label dblTLabel3;
		NumericEditor dblTWebThicknessEditor;
		NumericEditor dblTFlangeThicknessEditor;
		Label dblTShapeTypeLabel;
		Label dblTShapeSizeLabel;
		NumericEditor dblTHeightEditor;
		NumericEditor dblTWidthEditor;

		public Shape2DPage()
		: this(false)
		{
		}

		/// <summary>
		/// With preInitialize set, only the size and text are read from resources and no controls
		/// are built. The editor and sketch fields stay null until PostInitialize runs
		/// InitializeComponent.
		/// </summary>
		public Shape2DPage(bool preInitialize)
		{
			if(preInitialize)
			{
				preInitialized = true;
				System.Resources.ResourceManager resources = new System.Resources.ResourceManager(GetType());
				preInitSize = (System.Drawing.Size)resources.GetObject("$this.ClientSize");
				preInitText = resources.GetString("$this.Text");
			}
			else
			{
				InitializeComponent();
			}
		}

		public override void PostInitialize()
		{
			base.PostInitialize();

			InitializeComponent();
		}

		protected override void OnInitDialogPage(object sender, CyInitDialogEventArgs e)
		{
			try
			{
				// Each editor is placed at a point on its sketch with the same tag its label
				// shows, such as C2 for the rectangle width.
				rectSketch.AddControl(rectWidthEditor,new Vector2(56.0, 5.0),"C2");
				rectSketch.AddControl(rectHeightEditor,new Vector2(14.0, 56.0),"C1");

				ellipseSketch.AddControl(ellipseWidthEditor,new Vector2(56.0, 5.0),"D2");
				ellipseSketch.AddControl(ellipseHeightEditor,new Vector2(14.0, 56.0),"D1");

				dblTSketch.AddControl(dblTWidthEditor,new Vector2(51.0, 5.0),"C2");
				dblTSketch.AddControl(dblTHeightEditor,new Vector2(9.0, 56.0),"C1");
				dblTSketch.AddControl(dblTFlangeThicknessEditor,new Vector2(99.0, 30.0),"s");
				dblTSketch.AddControl(dblTWebThicknessEditor,new Vector2(65.0, 55.0),"t");

				Shape2DProperties shape2DProperties = Data as Shape2DProperties;

				if(shape2DProperties != null)
				{
					// The flag is raised because setting SelectedTab fires SelectedTabChanged.
					// That handler calls UpdateDialogData(true), which then returns at once
					// instead of overwriting the data with the editors' default values. The saved
					// value is restored afterwards.
					bool updatingDialogDataSave = updatingDialogData;
					updatingDialogData = true;

					try
					{
						// Any shape type other than ellipse or double-T falls back to the
						// rectangle tab.
						switch(shape2DProperties.ShapeType)
						{
							case Shape2DProperties.eShapeType.ellipse:
								shapeTabControl.SelectedTab = shapeTabControl.Tabs[1];
								break;
							case Shape2DProperties.eShapeType.doubleT:
								shapeTabControl.SelectedTab = shapeTabControl.Tabs[2];
								break;
							case Shape2DProperties.eShapeType.rect:
							default:
								shapeTabControl.SelectedTab = shapeTabControl.Tabs[0];
								break;
						}
					}
					catch(Exception ex)
					{
						string msg = ex.Message;
					}

					updatingDialogData = updatingDialogDataSave;
				}
			}
			catch(Exception ex)
			{
				string msg = ex.Message;
			}

			base.OnInitDialogPage(sender, e);
		}

		/// <summary>
		/// Returns Correct untouched while an update is already running, and Wrong when Data is not
		/// a Shape2DProperties.
		/// </summary>
		protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
		{
			if(updatingDialogData)
				return UpdateDialogDataResult.Correct;

			Shape2DProperties shape2DProperties = Data as Shape2DProperties;

			if(shape2DProperties == null)
				return UpdateDialogDataResult.Wrong;

			UpdateDialogDataResult updateDialogDataResult = UpdateDialogDataResult.Correct;

			if(!updateDialogData)
			{
				updatingDialogData = true;

				// Width and Height go into every tab's editors, so a tab switch shows the same
				// outer size.
				rectHeightEditor.Value = shape2DProperties.Height;
				rectWidthEditor.Value = shape2DProperties.Width;

				ellipseWidthEditor.Value = shape2DProperties.Width;
				ellipseHeightEditor.Value = shape2DProperties.Height;
				ellipseWallThicknessEditor.Value = shape2DProperties.WallThickness;

				dblTWidthEditor.Value = shape2DProperties.Width;
				dblTHeightEditor.Value = shape2DProperties.Height;
				dblTFlangeThicknessEditor.Value = shape2DProperties.FlangeThickness;
				dblTWebThicknessEditor.Value = shape2DProperties.WebThickness;

				updateDialogDataResult = UpdateDialogDataResult.ControlsFilledIn;
			}
			else
			{
				try
				{
					// The rectangle values are written first and then replaced by the selected
					// tab's values. If no tab is active, only these two are stored and ShapeType
					// keeps its old value.
					shape2DProperties.Height = rectHeightEditor.Value;
					shape2DProperties.Width = rectWidthEditor.Value;

					if(shapeTabControl.ActiveTab != null)
					{
						switch(shapeTabControl.SelectedTab.Index)
						{
							case 1:
								shape2DProperties.ShapeType = Shape2DProperties.eShapeType.ellipse;

								shape2DProperties.Width = ellipseWidthEditor.Value;
								shape2DProperties.Height = ellipseHeightEditor.Value;
								shape2DProperties.WallThickness = ellipseWallThicknessEditor.Value;
								break;
							case 2:
								shape2DProperties.ShapeType = Shape2DProperties.eShapeType.doubleT;

								shape2DProperties.Width = dblTWidthEditor.Value;
								shape2DProperties.Height = dblTHeightEditor.Value;
								shape2DProperties.FlangeThickness = dblTFlangeThicknessEditor.Value;
								shape2DProperties.WebThickness = dblTWebThicknessEditor.Value;
					        
								// Two flanges must fit in the height with a small margin,
								// otherwise the flange becomes a third of the height. For Height
								// 10 and flange 5, 10.05 > 10 gives 3.333.
								if(shape2DProperties.FlangeThickness*2.01 > shape2DProperties.Height)
									shape2DProperties.FlangeThickness = shape2DProperties.Height/3.0;
					        
								// A web of about 0.99 times the flange width or more is cut to 98%
								// of it: with Width 10, a web of 10 gives 10.1 > 10 and
								// becomes 9.8.
								if(shape2DProperties.WebThickness*1.01 > shape2DProperties.Width)
									shape2DProperties.WebThickness = shape2DProperties.Width*0.98;
								break;
							case 0:
							default:
								shape2DProperties.ShapeType = Shape2DProperties.eShapeType.rect;

								shape2DProperties.Height = rectHeightEditor.Value;
								shape2DProperties.Width = rectWidthEditor.Value;
								break;
						}
					}
				}
				catch(Exception ex)
				{
					string msg = ex.Message;
				}

				// DataFilledIn is returned even when an exception was caught above.
				updateDialogDataResult = UpdateDialogDataResult.DataFilledIn;
			}

			// The flag is cleared on both paths, not restored to an earlier value.
			updatingDialogData = false;

			return updateDialogDataResult;
		}

		/// <summary>
		/// The data is only rewritten when the integer value of the stored ShapeType differs from
		/// the new tab index. The write then takes its values from the newly selected tab's
		/// editors.
		/// </summary>
		private void shapeTabControl_SelectedTabChanged(object sender, SelectedTabChangedEventArgs e)
		{
			try
			{
				if(shapeTabControl.SelectedTab != null)
				{
					Shape2DProperties shape2DProperties = Data as Shape2DProperties;

					if(shape2DProperties != null)
					{
						if((int)shape2DProperties.ShapeType != shapeTabControl.SelectedTab.Index)
							UpdateDialogData(true);
					}
				}
			}
			catch(Exception ex)
			{
				string msg = ex.Message;
			}
		}

		/// <summary>
		/// Only OK writes the editors into the data here. On other results the data keeps whatever
		/// earlier tab changes wrote.
		/// </summary>
		protected override void OnFinishedDialogPage(object sender, CyFinishDialogEventArgs e)
		{
			if(e.Result == DialogResult.OK)
			{
				UpdateDialogDataResult updateDialogDataResult = UpdateDialogData(true);
			}

			base.OnFinishedDialogPage(sender, e);
		}
		
		protected override void Dispose(bool disposing)
		{
			if(disposing)
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// The editors default to 1 and most accept 0.001 to 10000, though the ellipse wall
		/// thickness sets no MinValue. Hidden pages sit at -10000, -10000.
		/// </summary>
		private void InitializeComponent()
		{			
			Infragistics.Win.Appearance ultraTabControlAppearance2 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance ultraTabControlAppearance1 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinTabControl.UltraTab ultraTab1 = new Infragistics.Win.UltraWinTabControl.UltraTab();
			Infragistics.Win.UltraWinTabControl.UltraTab ultraTab2 = new Infragistics.Win.UltraWinTabControl.UltraTab();
			Infragistics.Win.UltraWinTabControl.UltraTab ultraTab3 = new Infragistics.Win.UltraWinTabControl.UltraTab();
			this.rectTabPageControl = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
			this.rectSketch = new Brivelin.CyGUI.Sketches.SketchStatic();
			this.rectLabel2 = new System.Windows.Forms.Label();
			this.rectLabel1 = new System.Windows.Forms.Label();
			this.rectHeightEditor = new Brivelin.CyGUI.Controls.NumericEditor();
			this.rectWidthEditor = new Brivelin.CyGUI.Controls.NumericEditor();
			this.ellipseTabPageControl = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
			this.ellipseLabel3 = new System.Windows.Forms.Label();
			this.ellipseWallThicknessEditor = new Brivelin.CyGUI.Controls.NumericEditor();
			this.ellipseSketch = new Brivelin.CyGUI.Sketches.SketchStatic();
			this.ellipseLabel2 = new System.Windows.Forms.Label();
			this.ellipseLabel1 = new System.Windows.Forms.Label();
			this.ellipseHeightEditor = new Brivelin.CyGUI.Controls.NumericEditor();
			this.ellipseWidthEditor = new Brivelin.CyGUI.Controls.NumericEditor();
			this.dblTTabPageControl = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
			this.dblTSketch = new Brivelin.CyGUI.Sketches.SketchStatic();
			this.dblTLabel4 = new System.Windows.Forms.Label();
			this.dblTLabel3 = new System.Windows.Forms.Label();
			this.dblTWebThicknessEditor = new Brivelin.CyGUI.Controls.NumericEditor();
			this.dblTFlangeThicknessEditor = new Brivelin.CyGUI.Controls.NumericEditor();
			this.dblTShapeTypeLabel = new System.Windows.Forms.Label();
			this.dblTShapeSizeLabel = new System.Windows.Forms.Label();
			this.dblTHeightEditor = new Brivelin.CyGUI.Controls.NumericEditor();
			this.dblTWidthEditor = new Brivelin.CyGUI.Controls.NumericEditor();
			this.shapeTabControl = new Infragistics.Win.UltraWinTabControl.UltraTabControl();
			this.ultraTabPageControl2 = new Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage();
			this.rectTabPageControl.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.rectSketch)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.rectHeightEditor)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.rectWidthEditor)).BeginInit();
			this.ellipseTabPageControl.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.ellipseWallThicknessEditor)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.ellipseSketch)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.ellipseHeightEditor)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.ellipseWidthEditor)).BeginInit();
			this.dblTTabPageControl.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.dblTSketch)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.dblTWebThicknessEditor)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.dblTFlangeThicknessEditor)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.dblTHeightEditor)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.dblTWidthEditor)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.shapeTabControl)).BeginInit();
			this.shapeTabControl.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
			this.SuspendLayout();
			// 
			// rectTabPageControl
			// 
			this.rectTabPageControl.Controls.Add(this.rectSketch);
			this.rectTabPageControl.Controls.Add(this.rectLabel2);
			this.rectTabPageControl.Controls.Add(this.rectLabel1);
			this.rectTabPageControl.Controls.Add(this.rectHeightEditor);
			this.rectTabPageControl.Controls.Add(this.rectWidthEditor);
			this.rectTabPageControl.Location = new System.Drawing.Point(1, 20);
			this.rectTabPageControl.Name = "rectTabPageControl";
			this.rectTabPageControl.Size = new System.Drawing.Size(337, 125);
			// 
			// rectSketch
			// 
			this.rectSketch.BackColor = System.Drawing.Color.White;
			this.rectSketch.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.rectSketch.Image = global::Brivelin.PlugIns.PsiTherm.Properties.Resources.SketchRect110;
			this.rectSketch.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.rectSketch.Location = new System.Drawing.Point(221, 7);
			this.rectSketch.Name = "rectSketch";
			this.rectSketch.Size = new System.Drawing.Size(110, 110);
			this.rectSketch.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage;
			this.rectSketch.TabIndex = 6;
			this.rectSketch.TabStop = false;
			// 
			// rectLabel2
			// 
			this.rectLabel2.BackColor = System.Drawing.Color.Transparent;
			this.rectLabel2.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.rectLabel2.Location = new System.Drawing.Point(3, 36);
			this.rectLabel2.Name = "rectLabel2";
			this.rectLabel2.Size = new System.Drawing.Size(80, 21);
			this.rectLabel2.TabIndex = 5;
			this.rectLabel2.Text = "Height (C1):";
			this.rectLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// rectLabel1
			// 
			this.rectLabel1.BackColor = System.Drawing.Color.Transparent;
			this.rectLabel1.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.rectLabel1.Location = new System.Drawing.Point(3, 11);
			this.rectLabel1.Name = "rectLabel1";
			this.rectLabel1.Size = new System.Drawing.Size(81, 21);
			this.rectLabel1.TabIndex = 3;
			this.rectLabel1.Text = "Width (C2):";
			this.rectLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// rectHeightEditor
			// 
			this.rectHeightEditor.BackColor = System.Drawing.Color.Transparent;
			this.rectHeightEditor.DecimalPlaces = ((short)(-4));
			this.rectHeightEditor.LabelWidth = 40;
			this.rectHeightEditor.Location = new System.Drawing.Point(103, 36);
			this.rectHeightEditor.MaxValue = 10000.0;
			this.rectHeightEditor.MinValue = 0.001;
			this.rectHeightEditor.Name = "rectHeightEditor";
			this.rectHeightEditor.Size = new System.Drawing.Size(100, 21);
			this.rectHeightEditor.TabIndex = 2;
			this.rectHeightEditor.Value = 1;
			this.rectHeightEditor.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Double;
			// 
			// rectWidthEditor
			// 
			this.rectWidthEditor.BackColor = System.Drawing.Color.Transparent;
			this.rectWidthEditor.DecimalPlaces = ((short)(-4));
			this.rectWidthEditor.LabelWidth = 40;
			this.rectWidthEditor.Location = new System.Drawing.Point(103, 11);
			this.rectWidthEditor.MaxValue = 10000.0;
			this.rectWidthEditor.MinValue = 0.001;
			this.rectWidthEditor.Name = "rectWidthEditor";
			this.rectWidthEditor.Size = new System.Drawing.Size(100, 21);
			this.rectWidthEditor.TabIndex = 1;
			this.rectWidthEditor.Value = 1;
			this.rectWidthEditor.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Double;
			// 
			// ellipseTabPageControl
			// 
			this.ellipseTabPageControl.Controls.Add(this.ellipseLabel3);
			this.ellipseTabPageControl.Controls.Add(this.ellipseWallThicknessEditor);
			this.ellipseTabPageControl.Controls.Add(this.ellipseSketch);
			this.ellipseTabPageControl.Controls.Add(this.ellipseLabel2);
			this.ellipseTabPageControl.Controls.Add(this.ellipseLabel1);
			this.ellipseTabPageControl.Controls.Add(this.ellipseHeightEditor);
			this.ellipseTabPageControl.Controls.Add(this.ellipseWidthEditor);
			this.ellipseTabPageControl.Location = new System.Drawing.Point(-10000, -10000);
			this.ellipseTabPageControl.Name = "ellipseTabPageControl";
			this.ellipseTabPageControl.Size = new System.Drawing.Size(337, 125);
			// 
			// ellipseLabel3
			// 
			this.ellipseLabel3.BackColor = System.Drawing.Color.Transparent;
			this.ellipseLabel3.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.ellipseLabel3.Location = new System.Drawing.Point(4, 61);
			this.ellipseLabel3.Name = "ellipseLabel3";
			this.ellipseLabel3.Size = new System.Drawing.Size(103, 21);
			this.ellipseLabel3.TabIndex = 12;
			this.ellipseLabel3.Text = "Wall Thickness (t):";
			this.ellipseLabel3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// ellipseWallThicknessEditor
			// 
			this.ellipseWallThicknessEditor.BackColor = System.Drawing.Color.Transparent;
			this.ellipseWallThicknessEditor.DecimalPlaces = ((short)(-4));
			this.ellipseWallThicknessEditor.LabelWidth = 40;
			this.ellipseWallThicknessEditor.Location = new System.Drawing.Point(112, 61);
			this.ellipseWallThicknessEditor.MaxValue = 10000.0;
			this.ellipseWallThicknessEditor.Name = "ellipseWallThicknessEditor";
			this.ellipseWallThicknessEditor.Size = new System.Drawing.Size(100, 21);
			this.ellipseWallThicknessEditor.TabIndex = 11;
			this.ellipseWallThicknessEditor.Value = 1;
			this.ellipseWallThicknessEditor.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Double;
			// 
			// ellipseSketch
			// 
			this.ellipseSketch.BackColor = System.Drawing.Color.White;
			this.ellipseSketch.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.ellipseSketch.Image = global::Brivelin.PlugIns.PsiTherm.Properties.Resources.SketchEllipse110;
			this.ellipseSketch.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.ellipseSketch.Location = new System.Drawing.Point(221, 7);
			this.ellipseSketch.Name = "ellipseSketch";
			this.ellipseSketch.Size = new System.Drawing.Size(110, 110);
			this.ellipseSketch.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage;
			this.ellipseSketch.TabIndex = 10;
			this.ellipseSketch.TabStop = false;
			// 
			// ellipseLabel2
			// 
			this.ellipseLabel2.BackColor = System.Drawing.Color.Transparent;
			this.ellipseLabel2.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.ellipseLabel2.Location = new System.Drawing.Point(3, 34);
			this.ellipseLabel2.Name = "ellipseLabel2";
			this.ellipseLabel2.Size = new System.Drawing.Size(103, 21);
			this.ellipseLabel2.TabIndex = 9;
			this.ellipseLabel2.Text = "Height (D1):";
			this.ellipseLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// ellipseLabel1
			// 
			this.ellipseLabel1.BackColor = System.Drawing.Color.Transparent;
			this.ellipseLabel1.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.ellipseLabel1.Location = new System.Drawing.Point(3, 9);
			this.ellipseLabel1.Name = "ellipseLabel1";
			this.ellipseLabel1.Size = new System.Drawing.Size(103, 21);
			this.ellipseLabel1.TabIndex = 8;
			this.ellipseLabel1.Text = "Width (D2):";
			this.ellipseLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// ellipseHeightEditor
			// 
			this.ellipseHeightEditor.BackColor = System.Drawing.Color.Transparent;
			this.ellipseHeightEditor.DecimalPlaces = ((short)(-4));
			this.ellipseHeightEditor.LabelWidth = 40;
			this.ellipseHeightEditor.Location = new System.Drawing.Point(112, 34);
			this.ellipseHeightEditor.MaxValue = 10000.0;
			this.ellipseHeightEditor.MinValue = 0.001;
			this.ellipseHeightEditor.Name = "ellipseHeightEditor";
			this.ellipseHeightEditor.Size = new System.Drawing.Size(100, 21);
			this.ellipseHeightEditor.TabIndex = 7;
			this.ellipseHeightEditor.Value = 1;
			this.ellipseHeightEditor.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Double;
			// 
			// ellipseWidthEditor
			// 
			this.ellipseWidthEditor.BackColor = System.Drawing.Color.Transparent;
			this.ellipseWidthEditor.DecimalPlaces = ((short)(-4));
			this.ellipseWidthEditor.LabelWidth = 40;
			this.ellipseWidthEditor.Location = new System.Drawing.Point(112, 9);
			this.ellipseWidthEditor.MaxValue = 10000.0;
			this.ellipseWidthEditor.MinValue = 0.001;
			this.ellipseWidthEditor.Name = "ellipseWidthEditor";
			this.ellipseWidthEditor.Size = new System.Drawing.Size(100, 21);
			this.ellipseWidthEditor.TabIndex = 6;
			this.ellipseWidthEditor.Value = 1;
			this.ellipseWidthEditor.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Double;
			// 
			// dblTTabPageControl
			// 
			this.dblTTabPageControl.Controls.Add(this.dblTSketch);
			this.dblTTabPageControl.Controls.Add(this.dblTLabel4);
			this.dblTTabPageControl.Controls.Add(this.dblTLabel3);
			this.dblTTabPageControl.Controls.Add(this.dblTWebThicknessEditor);
			this.dblTTabPageControl.Controls.Add(this.dblTFlangeThicknessEditor);
			this.dblTTabPageControl.Controls.Add(this.dblTShapeTypeLabel);
			this.dblTTabPageControl.Controls.Add(this.dblTShapeSizeLabel);
			this.dblTTabPageControl.Controls.Add(this.dblTHeightEditor);
			this.dblTTabPageControl.Controls.Add(this.dblTWidthEditor);
			this.dblTTabPageControl.Location = new System.Drawing.Point(-10000, -10000);
			this.dblTTabPageControl.Name = "dblTTabPageControl";
			this.dblTTabPageControl.Size = new System.Drawing.Size(337, 125);
			// 
			// dblTSketch
			// 
			this.dblTSketch.BackColor = System.Drawing.Color.White;
			this.dblTSketch.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.dblTSketch.Image = global::Brivelin.PlugIns.PsiTherm.Properties.Resources.SketchDoubleT110;
			this.dblTSketch.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.dblTSketch.Location = new System.Drawing.Point(221, 7);
			this.dblTSketch.Name = "dblTSketch";
			this.dblTSketch.Size = new System.Drawing.Size(110, 110);
			this.dblTSketch.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage;
			this.dblTSketch.TabIndex = 14;
			this.dblTSketch.TabStop = false;
			// 
			// dblTLabel4
			// 
			this.dblTLabel4.BackColor = System.Drawing.Color.Transparent;
			this.dblTLabel4.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.dblTLabel4.Location = new System.Drawing.Point(5, 83);
			this.dblTLabel4.Name = "dblTLabel4";
			this.dblTLabel4.Size = new System.Drawing.Size(80, 21);
			this.dblTLabel4.TabIndex = 13;
			this.dblTLabel4.Text = "Web Thick. (t):";
			this.dblTLabel4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// dblTLabel3
			// 
			this.dblTLabel3.BackColor = System.Drawing.Color.Transparent;
			this.dblTLabel3.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.dblTLabel3.Location = new System.Drawing.Point(5, 58);
			this.dblTLabel3.Name = "dblTLabel3";
			this.dblTLabel3.Size = new System.Drawing.Size(101, 21);
			this.dblTLabel3.TabIndex = 12;
			this.dblTLabel3.Text = "Flange Thick. (s):";
			this.dblTLabel3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// dblTWebThicknessEditor
			// 
			this.dblTWebThicknessEditor.BackColor = System.Drawing.Color.Transparent;
			this.dblTWebThicknessEditor.DecimalPlaces = ((short)(-4));
			this.dblTWebThicknessEditor.LabelWidth = 40;
			this.dblTWebThicknessEditor.Location = new System.Drawing.Point(112, 83);
			this.dblTWebThicknessEditor.MaxValue = 10000.0;
			this.dblTWebThicknessEditor.MinValue = 0.001;
			this.dblTWebThicknessEditor.Name = "dblTWebThicknessEditor";
			this.dblTWebThicknessEditor.Size = new System.Drawing.Size(100, 21);
			this.dblTWebThicknessEditor.TabIndex = 11;
			this.dblTWebThicknessEditor.Value = 1;
			this.dblTWebThicknessEditor.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Double;
			// 
			// dblTFlangeThicknessEditor
			// 
			this.dblTFlangeThicknessEditor.BackColor = System.Drawing.Color.Transparent;
			this.dblTFlangeThicknessEditor.DecimalPlaces = ((short)(-4));
			this.dblTFlangeThicknessEditor.LabelWidth = 40;
			this.dblTFlangeThicknessEditor.Location = new System.Drawing.Point(112, 58);
			this.dblTFlangeThicknessEditor.MaxValue = 10000.0;
			this.dblTFlangeThicknessEditor.MinValue = 0.001;
			this.dblTFlangeThicknessEditor.Name = "dblTFlangeThicknessEditor";
			this.dblTFlangeThicknessEditor.Size = new System.Drawing.Size(100, 21);
			this.dblTFlangeThicknessEditor.TabIndex = 10;
			this.dblTFlangeThicknessEditor.Value = 1;
			this.dblTFlangeThicknessEditor.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Double;
			// 
			// dblTShapeTypeLabel
			// 
			this.dblTShapeTypeLabel.BackColor = System.Drawing.Color.Transparent;
			this.dblTShapeTypeLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.dblTShapeTypeLabel.Location = new System.Drawing.Point(5, 34);
			this.dblTShapeTypeLabel.Name = "dblTShapeTypeLabel";
			this.dblTShapeTypeLabel.Size = new System.Drawing.Size(80, 21);
			this.dblTShapeTypeLabel.TabIndex = 9;
			this.dblTShapeTypeLabel.Text = "Height (C1):";
			this.dblTShapeTypeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// dblTShapeSizeLabel
			// 
			this.dblTShapeSizeLabel.BackColor = System.Drawing.Color.Transparent;
			this.dblTShapeSizeLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.dblTShapeSizeLabel.Location = new System.Drawing.Point(5, 9);
			this.dblTShapeSizeLabel.Name = "dblTShapeSizeLabel";
			this.dblTShapeSizeLabel.Size = new System.Drawing.Size(81, 21);
			this.dblTShapeSizeLabel.TabIndex = 8;
			this.dblTShapeSizeLabel.Text = "Width (C2):";
			this.dblTShapeSizeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// dblTHeightEditor
			// 
			this.dblTHeightEditor.BackColor = System.Drawing.Color.Transparent;
			this.dblTHeightEditor.DecimalPlaces = ((short)(-4));
			this.dblTHeightEditor.LabelWidth = 40;
			this.dblTHeightEditor.Location = new System.Drawing.Point(112, 34);
			this.dblTHeightEditor.MaxValue = 10000.0;
			this.dblTHeightEditor.MinValue = 0.001;
			this.dblTHeightEditor.Name = "dblTHeightEditor";
			this.dblTHeightEditor.Size = new System.Drawing.Size(100, 21);
			this.dblTHeightEditor.TabIndex = 7;
			this.dblTHeightEditor.Value = 1;
			this.dblTHeightEditor.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Double;
			// 
			// dblTWidthEditor
			// 
			this.dblTWidthEditor.BackColor = System.Drawing.Color.Transparent;
			this.dblTWidthEditor.DecimalPlaces = ((short)(-4));
			this.dblTWidthEditor.LabelWidth = 40;
			this.dblTWidthEditor.Location = new System.Drawing.Point(112, 9);
			this.dblTWidthEditor.MaxValue = 10000.0;
			this.dblTWidthEditor.MinValue = 0.001;
			this.dblTWidthEditor.Name = "dblTWidthEditor";
			this.dblTWidthEditor.Size = new System.Drawing.Size(100, 21);
			this.dblTWidthEditor.TabIndex = 6;
			this.dblTWidthEditor.Value = 1;
			this.dblTWidthEditor.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Double;
			// 
			// shapeTabControl
			// 
			appearance1.BackColor = System.Drawing.Color.Transparent;
			this.shapeTabControl.Appearance = appearance1;
			ultraTabControlAppearance1.BackColor = System.Drawing.Color.Transparent;
			this.shapeTabControl.ClientAreaAppearance = ultraTabControlAppearance1;
			ultraTabControlAppearance2.BackColor = System.Drawing.Color.Transparent;
			ultraTabControlAppearance2.BackColorAlpha = Infragistics.Win.Alpha.Transparent;
			this.shapeTabControl.CloseButtonAppearance = ultraTabControlAppearance2;
			this.shapeTabControl.Controls.Add(this.ultraTabPageControl2);
			this.shapeTabControl.Controls.Add(this.rectTabPageControl);
			this.shapeTabControl.Controls.Add(this.ellipseTabPageControl);
			this.shapeTabControl.Controls.Add(this.dblTTabPageControl);
			this.shapeTabControl.Location = new System.Drawing.Point(13, 14);
			this.shapeTabControl.Name = "shapeTabControl";
			this.shapeTabControl.SharedControlsPage = this.ultraTabPageControl2;
			this.shapeTabControl.Size = new System.Drawing.Size(339, 146);
			this.shapeTabControl.Style = Infragistics.Win.UltraWinTabControl.UltraTabControlStyle.VisioOffice2003;
			this.shapeTabControl.TabIndex = 24;
			ultraTab1.TabPage = this.rectTabPageControl;
			ultraTab1.Text = "C - Shape";
			ultraTab2.TabPage = this.ellipseTabPageControl;
			ultraTab2.Text = "Hollow Tube";
			ultraTab3.TabPage = this.dblTTabPageControl;
			ultraTab3.Text = "Double-T";
			this.shapeTabControl.Tabs.AddRange(new Infragistics.Win.UltraWinTabControl.UltraTab[] {
            ultraTab1,
            ultraTab2,
            ultraTab3});
			this.shapeTabControl.ViewStyle = Infragistics.Win.UltraWinTabControl.ViewStyle.Office2003;
			this.shapeTabControl.SelectedTabChanged += new Infragistics.Win.UltraWinTabControl.SelectedTabChangedEventHandler(this.shapeTabControl_SelectedTabChanged);
			// 
			// ultraTabPageControl2
			// 
			this.ultraTabPageControl2.Location = new System.Drawing.Point(-10000, -10000);
			this.ultraTabPageControl2.Name = "ultraTabPageControl2";
			this.ultraTabPageControl2.Size = new System.Drawing.Size(337, 125);
			// 
			// Shape2DPage
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.shapeTabControl);
			this.Name = "ShapePage";
			this.Size = new System.Drawing.Size(361, 217);
			this.rectTabPageControl.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.rectSketch)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.rectHeightEditor)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.rectWidthEditor)).EndInit();
			this.ellipseTabPageControl.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.ellipseWallThicknessEditor)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.ellipseSketch)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.ellipseHeightEditor)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.ellipseWidthEditor)).EndInit();
			this.dblTTabPageControl.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.dblTSketch)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.dblTWebThicknessEditor)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.dblTFlangeThicknessEditor)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.dblTHeightEditor)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.dblTWidthEditor)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.shapeTabControl)).EndInit();
			this.shapeTabControl.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this)).EndInit();
			this.ResumeLayout(false);
		}
	}
}
