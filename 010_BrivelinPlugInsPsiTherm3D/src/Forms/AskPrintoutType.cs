/*
 * A small dialog asks whether a printout should be a bitmap (index 0) or a metafile (index 1). The
 * caller passes the starting index, the Load handler checks the matching radio button, and each
 * button's CheckedChanged handler writes its index back for ChooseIndex to return after the dialog
 * closes. With any other starting index neither button is checked, and ChooseIndex keeps that
 * value until a button is clicked.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.DalraVel;
using Brivelin.PrilaZo;

namespace Brivelin.PlugIns.PsiTherm3D.Forms
{
	/// <summary>
	/// AskPrintoutType
	/// </summary>
	public class AskPrintoutType : CyDialog
	{
		//radio buttons
		System.Windows.Forms.RadioButton radioBitmap;
		System.Windows.Forms.RadioButton radioMetafile;

		int chooseIndex = 0;

		System.ComponentModel.IContainer components;

		public AskPrintoutType()
			: base()
		{
			// Required for Win Form Designer support
			InitializeComponent();
		}

		public AskPrintoutType(int chooseIndex)
			: base()
		{
			this.chooseIndex = chooseIndex;
			InitializeComponent();
		}

		public int ChooseIndex
		{
			get
			{
				return this.chooseIndex;
			}
		}

		// General

		/// <summary>
		/// Dialog load handler
		/// </summary>
		private void Local_OnInitDialog(object sender, EventArgs e)
		{
			this.radioBitmap.Checked = (this.chooseIndex == 0);
			this.radioMetafile.Checked = (this.chooseIndex == 1);
		}

		#region CONTROLS NOTIFICATION HANDLERS

		/// <summary>
		/// Bitmap selection has been changed
		/// </summary>
		private void OnRadioBitmapClicked(object sender, EventArgs e)
		{
			// CheckedChanged fires both when a button is checked and when it is unchecked, so only
			// the newly checked button changes the index.
			if (this.radioBitmap.Checked)
			{
				this.chooseIndex = 0;
			}
		}
		/// <summary>
		/// Metafile selection has been changed
		/// </summary>
		private void OnRadioMetafileClicked(object sender, EventArgs e)
		{
			if (this.radioMetafile.Checked)
			{
				this.chooseIndex = 1;
			}
		}
		#endregion

		#region Microsoft generated code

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
		/// Required method for Designer support - do not modify
		/// the contents of this method with the Code Editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AskPrintoutType));
			this.radioBitmap = new System.Windows.Forms.RadioButton();
			this.radioMetafile = new System.Windows.Forms.RadioButton();
			this.SuspendLayout();
			// 
			// radioBitmap
			// 
			resources.ApplyResources(this.radioBitmap, "radioBitmap");
			this.radioBitmap.Name = "radioBitmap";
			this.radioBitmap.TabStop = true;
			this.radioBitmap.UseVisualStyleBackColor = true;
			this.radioBitmap.CheckedChanged += new System.EventHandler(this.OnRadioBitmapClicked);
			// 
			// radioMetafile
			// 
			resources.ApplyResources(this.radioMetafile, "radioMetafile");
			this.radioMetafile.Name = "radioMetafile";
			this.radioMetafile.TabStop = true;
			this.radioMetafile.UseVisualStyleBackColor = true;
			this.radioMetafile.CheckedChanged += new System.EventHandler(this.OnRadioMetafileClicked);
			// 
			// AskPrintoutType
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.radioMetafile);
			this.Controls.Add(this.radioBitmap);
			this.Name = "AskPrintoutType";
			this.Load += new System.EventHandler(this.Local_OnInitDialog);
			this.Controls.SetChildIndex(this.radioBitmap, 0);
			this.Controls.SetChildIndex(this.radioMetafile, 0);
			this.ResumeLayout(false);
			this.PerformLayout();
		}
		#endregion
	}
}
