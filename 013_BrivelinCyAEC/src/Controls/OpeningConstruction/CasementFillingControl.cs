/*
 * Popup panel for one casement's filling, made up of a filling-type option set, a depth editor,
 * and inside and outside material lists. InitializeContent fills both material lists from the
 * construction properties, and InitializeData then copies the casement's filling into the
 * controls. Both set eventsLocked while they work, so the change handlers do not write back. With
 * the lock off, each handler writes its control's value into casement.Filling and raises
 * FillingChanged. The casement is set from outside and may be null, in which case the handlers and
 * InitializeData do nothing.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;

using Brivelin.CyGUI;
using Brivelin.CyAEC;
using Brivelin.CyAEC.Collections;
using Brivelin.CyAEC.Materials;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.OpeningConstruction;

namespace Brivelin.CyAEC.Controls.OpeningConstruction
{
	/// <summary>
	/// Allows editing of filling parameters of a casement.
	/// </summary>
	public class CasementFillingControl : System.Windows.Forms.UserControl
	{
		public CasementFillingControl()
		{
			InitializeComponent();
		}

		#region Events
		/// <summary>
		/// Occurs when the user changed one of the filling parameters.
		/// </summary>
		[Description( "Occurs when the user changed one of the filling parameters.")]
		public event EventHandler FillingChanged;

		#endregion

		#region Public Methods
		/// <summary>
		/// With null properties both lists are disabled but keep whatever items they already had.
		/// </summary>
		public void InitializeContent( OpeningConstructionProperties constructionProperties )
		{
			this.eventsLocked = true;

			try
			{
				if (constructionProperties != null)
				{
					this.cbMaterialFillingInside.Enabled = true ;
					this.cbMaterialFillingOutside.Enabled = true ;
					this.cbMaterialFillingInside.Items.Clear();
					this.cbMaterialFillingOutside.Items.Clear();
					
					// The enumerator is disposed in the finally block only if it implements
					// IDisposable, so an exception while reading names still reaches Dispose.
					IAECMaterialEnumerator En = constructionProperties.Materials.GetEnumerator();
					try
					{
						while (En.MoveNext())
						{
							IAECMaterial material = En.Current;
							// Both lists receive the same name at the same index, so a list index
							// matches the material's position in enumeration order for both inside
							// and outside.
							int ndx1 = cbMaterialFillingInside.Items.Add (material.Name );
							int ndx2 = cbMaterialFillingOutside.Items.Add (material.Name );
						}
					}
					finally
					{
						IDisposable disposable = En as IDisposable;
						if (disposable != null)
						{
							disposable.Dispose();
						}
					}
				}
				else
				{
					this.cbMaterialFillingInside.Enabled = false ;
					this.cbMaterialFillingOutside.Enabled = false ;
				}
			}
			finally
			{
				this.eventsLocked = false;
			}
		}
		#endregion

		#region Public Properties
		[Browsable( false )]
		[DesignerSerializationVisibility( System.ComponentModel.DesignerSerializationVisibility.Hidden )]
		public Casement Casement
		{
			get 
			{
				return this.casement;
			}
			set 
			{
				this.casement = value;
			}
		}
		
		#endregion

		#region Private Methods

		/// <summary>
		/// Copies the casement's filling into the controls without firing change events; with no
		/// Casement set the controls are left as they are.
		/// </summary>
		internal void InitializeData()
		{
			if (this.casement == null)
				return;

			this.eventsLocked = true;

			try
			{
				// A null filling selects Blank; any non-null filling is shown as SolidGray.
				if (this.casement.Filling == null)
				{
					this.filling_options.Value = FillingOptionButtons.Blank;
				}
				else if (this.casement.Filling is Brivelin.CyAEC.Elements.OpeningConstruction.FillingSolid)
				{
					this.filling_options.Value = FillingOptionButtons.SolidGray;
				}
				else
				{
					this.filling_options.Value = FillingOptionButtons.SolidGray;
				}


				// Depth and materials are loaded only for a non-null filling, so a blank filling
				// leaves these controls showing their previous values.
				if (this.casement.Filling != null)
				{
					this.edFillingDepth.Value = this.casement.Filling.Depth;
					if (this.cbMaterialFillingInside.Enabled)
					{
						// The stored index must be within the list's item count, because ComboBox
						// rejects an out-of-range SelectedIndex.
						if (this.cbMaterialFillingInside.Items.Count > 0)
							this.cbMaterialFillingInside.SelectedIndex = this.casement.Filling.MaterialIndexInside;
					}
					if (this.cbMaterialFillingOutside.Enabled)
					{
						if (this.cbMaterialFillingOutside.Items.Count > 0)
							this.cbMaterialFillingOutside.SelectedIndex = this.casement.Filling.MaterialIndexOutside;
					}
				}
			}
			finally
			{
				this.eventsLocked = false;
			}
		}

		protected virtual void FireFillingChanged()
		{
			 if (this.FillingChanged != null) this.FillingChanged(this, EventArgs.Empty);
		}
	
		/// <summary>
		/// Blank clears the filling. Every other choice, including any option not named in the
		/// switch, ensures the filling is a FillingSolid and keeps an existing one so its depth and
		/// materials survive. FillingChanged fires even when nothing was replaced.
		/// </summary>
		private void FillingBlackButtons_ValueChanged(object sender, System.EventArgs e)
		{
            if (this.eventsLocked || (this.casement == null))
                return;

			switch ((FillingOptionButtons)this.filling_options.Value)
			{
				case FillingOptionButtons.Blank:
				{
					if (this.casement.Filling != null)
					{
						this.casement.Filling = null;
					}
					break;
				}
				case FillingOptionButtons.SolidGray:
				default:
				{
					if (!(this.casement.Filling is Brivelin.CyAEC.Elements.OpeningConstruction.FillingSolid))
					{
						this.casement.Filling = new Brivelin.CyAEC.Elements.OpeningConstruction.FillingSolid(this.casement);
					}
					break;
				}
			}

			this.FireFillingChanged();
		}

		private void EdFillingDepth_ValueChanged(object sender, System.EventArgs e)
		{
			// The depth and material handlers need an existing filling; while Blank is selected,
			// their edits are dropped and no event fires.
			if (this.eventsLocked || this.casement == null || this.casement.Filling == null)
                return;

			this.casement.Filling.Depth = this.edFillingDepth.Value;
			this.FireFillingChanged();
		}

		private void CbMaterialFillingInside_SelectedIndexChanged(object sender, System.EventArgs e)
		{
            if (this.eventsLocked || this.casement == null || this.casement.Filling == null)
                return;

			// The list index is stored directly as the material index, which depends on the list
			// order built by InitializeContent.
			this.casement.Filling.MaterialIndexInside = this.cbMaterialFillingInside.SelectedIndex;
			this.FireFillingChanged();
		}

		private void CbMaterialFillingOutside_SelectedIndexChanged(object sender, System.EventArgs e)
		{
            if (this.eventsLocked || this.casement == null || this.casement.Filling == null)
                return;

			this.casement.Filling.MaterialIndexOutside = this.cbMaterialFillingOutside.SelectedIndex;
			this.FireFillingChanged();
		}

		#endregion

		#region Component Designer generated code
		private System.Windows.Forms.Label label1;
		private Brivelin.CyGUI.Controls.NumericEditor edFillingDepth;
		private System.Windows.Forms.Label label2;
		private UltraOptionSet filling_options;
 
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.Label label4;
		private System.Windows.Forms.ComboBox cbMaterialFillingInside;
		private System.Windows.Forms.ComboBox cbMaterialFillingOutside;
		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
		
		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if (disposing)
			{
				if (this.components != null) 
				{
					this.components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Component Designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CasementFillingControl));
			Infragistics.Win.ValueListItem valueListItem1 = new Infragistics.Win.ValueListItem();
			Infragistics.Win.ValueListItem valueListItem2 = new Infragistics.Win.ValueListItem();
			Infragistics.Win.ValueListItem valueListItem3 = new Infragistics.Win.ValueListItem();
			Infragistics.Win.ValueListItem valueListItem4 = new Infragistics.Win.ValueListItem();
			this.label1 = new System.Windows.Forms.Label();
			this.edFillingDepth = new Brivelin.CyGUI.Controls.NumericEditor();
			this.label2 = new System.Windows.Forms.Label();
			this.filling_options = new Infragistics.Win.UltraWinEditors.UltraOptionSet();
			this.label3 = new System.Windows.Forms.Label();
			this.label4 = new System.Windows.Forms.Label();
			this.cbMaterialFillingInside = new System.Windows.Forms.ComboBox();
			this.cbMaterialFillingOutside = new System.Windows.Forms.ComboBox();
			((System.ComponentModel.ISupportInitialize)(this.edFillingDepth)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.filling_options)).BeginInit();
			this.SuspendLayout();
			// 
			// label1
			// 
			resources.ApplyResources(this.label1, A.PP.L(0x13408));
			this.label1.Name = A.PP.L(0x13408);
			// 
			// edFillingDepth
			// 
			this.edFillingDepth.BackColor = System.Drawing.Color.Transparent;
			this.edFillingDepth.LabelWidth = 24;
			resources.ApplyResources(this.edFillingDepth, A.PP.L(0x13419));
			this.edFillingDepth.MaxValue = 1;
			this.edFillingDepth.Name = A.PP.L(0x13419);
			this.edFillingDepth.Value = 1;
			this.edFillingDepth.ValueType = Brivelin.CyGUI.Controls.NumericValueType.AbsoluteLength;
			this.edFillingDepth.ValueChanged += new System.EventHandler(this.EdFillingDepth_ValueChanged);
			// 
			// label2
			// 
			resources.ApplyResources(this.label2, A.PP.L(0x1342a));
			this.label2.Name = A.PP.L(0x1342a);
			// 
			// filling_options
			// 
			this.filling_options.BackColor = System.Drawing.Color.Transparent;
			this.filling_options.BackColorInternal = System.Drawing.Color.Transparent;
			this.filling_options.BorderStyle = Infragistics.Win.UIElementBorderStyle.None;
			valueListItem1.DataValue = Brivelin.CyAEC.Controls.OpeningConstruction.FillingOptionButtons.Blank;
			resources.ApplyResources(valueListItem1, A.PP.L(0x64c8));
			valueListItem2.DataValue = Brivelin.CyAEC.Controls.OpeningConstruction.FillingOptionButtons.SolidGray;
			resources.ApplyResources(valueListItem2, A.PP.L(0x6502));
			valueListItem3.DataValue = Brivelin.CyAEC.Controls.OpeningConstruction.FillingOptionButtons.SolidBlue;
			resources.ApplyResources(valueListItem3, A.PP.L(0x653c));
			valueListItem4.DataValue = Brivelin.CyAEC.Controls.OpeningConstruction.FillingOptionButtons.HoneyComb;
			resources.ApplyResources(valueListItem4, A.PP.L(0x65b4));
			this.filling_options.Items.AddRange(new Infragistics.Win.ValueListItem[] {
            valueListItem1,
            valueListItem2,
            valueListItem3,
            valueListItem4});
			this.filling_options.ItemSpacingHorizontal = 2;
			this.filling_options.ItemSpacingVertical = 2;
			resources.ApplyResources(this.filling_options, A.PP.L(0x13447));
			this.filling_options.Name = A.PP.L(0x13447);
			this.filling_options.TextIndentation = 2;
			this.filling_options.ValueChanged += new System.EventHandler(this.FillingBlackButtons_ValueChanged);
			// 
			// label3
			// 
			resources.ApplyResources(this.label3, A.PP.L(0x13464));
			this.label3.Name = A.PP.L(0x13464);
			// 
			// label4
			// 
			resources.ApplyResources(this.label4, A.PP.L(0x1347d));
			this.label4.Name = A.PP.L(0x1347d);
			// 
			// cbMaterialFillingInside
			// 
			this.cbMaterialFillingInside.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cbMaterialFillingInside.FormattingEnabled = true;
			resources.ApplyResources(this.cbMaterialFillingInside, A.PP.L(0x13498));
			this.cbMaterialFillingInside.Name = A.PP.L(0x13498);
			this.cbMaterialFillingInside.SelectedIndexChanged += new System.EventHandler(this.CbMaterialFillingInside_SelectedIndexChanged);
			// 
			// cbMaterialFillingOutside
			// 
			this.cbMaterialFillingOutside.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cbMaterialFillingOutside.FormattingEnabled = true;
			resources.ApplyResources(this.cbMaterialFillingOutside, A.PP.L(0x134b1));
			this.cbMaterialFillingOutside.Name = A.PP.L(0x134b1);
			this.cbMaterialFillingOutside.SelectedIndexChanged += new System.EventHandler(this.CbMaterialFillingOutside_SelectedIndexChanged);
			// 
			// CasementFillingControl
			// 
			resources.ApplyResources(this, A.PP.L(0x12f8));
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.cbMaterialFillingOutside);
			this.Controls.Add(this.cbMaterialFillingInside);
			this.Controls.Add(this.label4);
			this.Controls.Add(this.label3);
			this.Controls.Add(this.label1);
			this.Controls.Add(this.edFillingDepth);
			this.Controls.Add(this.label2);
			this.Controls.Add(this.filling_options);
			this.Name = A.PP.L(0x134cc);
			((System.ComponentModel.ISupportInitialize)(this.edFillingDepth)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.filling_options)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion

		#endregion
	
		#region variables
        /// <summary>
        /// Edited in place: the handlers change this casement's Filling directly, and the owner
        /// learns of it only through FillingChanged.
        /// </summary>
        private Brivelin.CyAEC.Elements.OpeningConstruction.Casement casement;
		/// <summary>
		/// True while the controls are being filled from code, so their change handlers return
		/// without touching the casement.
		/// </summary>
		private bool eventsLocked;

		#endregion
	}
}
