/*
 * Wraps an AECMaterialSelector that is built only on the first InitMaterialSelector call and
 * docked to fill this control. It keeps its own copy of the selected material. Before
 * initialization, AecMaterial returns a clone of AECMaterial.Default. After it, AecMaterial holds
 * a clone of the given default, replaced by a clone of the selector's material on each change. It
 * raises no event of its own, so callers read AecMaterial.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.CyAEC.Collections;

namespace Brivelin.CyAEC.Materials
{
	/// <summary>
	/// Custom user control to select a AEC material.
	/// </summary>
	public class UserMaterialSelector : System.Windows.Forms.UserControl
	{
		private AECMaterialSelector mMaterialSelector;
		private AECMaterial mMaterial;
		private System.ComponentModel.IContainer components;

		private Brivelin.CyAEC.Collections.AECMaterialList mMaterialList = new AECMaterialList();

		/// <summary>Default Constructor</summary>
		public UserMaterialSelector() : base()
		{
			InitializeComponent();

			// Gives AecMaterial a value even if InitMaterialSelector is never called.
			mMaterial = AECMaterial.Default.Clone() as AECMaterial;
			int x = mMaterialList.Add(mMaterial);
		}

		/// <summary>Gets the selected material.</summary>
		public IAECMaterial AecMaterial
		{
			get
			{
				return mMaterial;
			}
		}

		/// <summary>Initializes the material selector</summary>
		public void InitMaterialSelector(IAECMaterial defaultMaterial)
		{
			// Later calls do nothing, so their defaultMaterial is ignored.
			if (mMaterialSelector == null)
			{
				this.mMaterialSelector = new AECMaterialSelector();
				((System.ComponentModel.ISupportInitialize)(this.mMaterialSelector)).BeginInit();
				
				// 
				// mMaterialSelector
				// 
				this.mMaterialSelector.Location = new System.Drawing.Point(35, 17);
				this.mMaterialSelector.Name = "Material";
				this.mMaterialSelector.Size = new System.Drawing.Size(144, 24);
				this.mMaterialSelector.TabIndex = 0;
				this.mMaterialSelector.Dock = DockStyle.Fill;

				((System.ComponentModel.ISupportInitialize)(this.mMaterialSelector)).EndInit();
				this.Controls.Add(this.mMaterialSelector);

				// defaultMaterial is dereferenced here, so it must not be null. The selector gets
				// a one-entry list with that entry selected at index 0.
				mMaterial = defaultMaterial.Clone() as AECMaterial;
				Brivelin.CyAEC.Collections.AECMaterialList materialList = new AECMaterialList();
				int x = materialList.Add(mMaterial);
				mMaterialSelector.InitializeSelection(materialList, 0);

				// Subscribed after InitializeSelection, so any change raised during that call does
				// not reach the handler.
				this.mMaterialSelector.MaterialChanged += new EventHandler(this.OnMaterialSelectorMaterialChanged);
			}
		}

		private void OnMaterialSelectorMaterialChanged(object sender, System.EventArgs e)
		{
			// A null selection keeps the previous material rather than clearing it.
			if (this.mMaterialSelector.Material != null)
				this.mMaterial = this.mMaterialSelector.Material.Clone() as AECMaterial;
		}


		protected override void Dispose(bool disposing)
		{
			if(disposing)
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		#region Component Designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.SuspendLayout();
			// 
			// UserMaterialSelector
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Name = "UserMaterialSelector";
			this.Size = new System.Drawing.Size(160, 24);
			this.ResumeLayout(false);
		}
		#endregion
	}
}
