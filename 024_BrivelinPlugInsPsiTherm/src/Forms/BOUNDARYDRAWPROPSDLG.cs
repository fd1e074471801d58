using System;
using Brivelin.PlugIns.PsiTherm.Elements.Boundarys;
using Brivelin.CyGUI.Base;
using Infragistics.Win;


namespace Brivelin.PlugIns.PsiTherm.Forms
{
	public partial class BoundaryDrawPropsDlg : CyDialog
	{
		/// <summary>
		/// Re-entrancy guard for DocumentChanged; unchecking ckHeatflow inside the handler raises
		/// CheckedChanged again, and this flag makes that nested call return at once.
		/// </summary>
		private bool mDoEvents = false;
		private BoundaryDrawProperties wProps = null;

		/// <summary>
		/// Creates the dialog.
		/// </summary>
		public BoundaryDrawPropsDlg ()
		: base (DialogCreateFlags.None)
		{
			this.InitializeComponent ();
		}

		/// <summary>
		/// Enters the values of a class to the Dialog.
		/// </summary>
		/// <param name="p">The BoundaryDrawProperties class.</param>
		public void SetValuesToDialog (BoundaryDrawProperties p)
		{
			// Heat flow is forced off on the caller's object before the checkbox is set, so the
			// dialog never shows it for this model.
			if ( BoundaryElement.IsInsulationFineMeshModel (false) )
				p.WithHeatflow = false;

			// Set the checkbox checks to the values of our class
			this.ckNumber.Checked = p.WithNumber;
			this.ckTurbulator.Checked = p.WithRs;
			this.ckTemperature.Checked = p.WithTemperature;
			this.ckHeatflow.Checked = p.WithHeatflow;
			this.neTextHeight.Value = p.TextHeight;
			this.neSymbolHeight.Value = p.SymbolHeight;

			// Generate an object for local storage, used for storing active settings values
			this.wProps = new BoundaryDrawProperties (p);
		}

		/// <summary>
		/// Gets the values of the dialog and writes them to the Class
		/// </summary>
		/// <param name="p">The BoundaryDrawProperties class.</param>
		public void GetValuesFromDialog (BoundaryDrawProperties p)
		{
			p.WithNumber = this.ckNumber.Checked;
			p.WithRs = this.ckTurbulator.Checked;
			p.WithTemperature = this.ckTemperature.Checked;
			p.WithHeatflow = this.ckHeatflow.Checked;
			p.TextHeight = this.neTextHeight.Value;
			p.SymbolHeight = this.neSymbolHeight.Value;
		}

        /// <summary>
        /// The event handler called whenever any dlg item changes, to update the label preview 
        /// </summary>
		private void DocumentChanged (object sender, EventArgs e)
		{
			// Only the heat flow box is vetoed; the other boxes pass straight to the preview.
			if ( sender == this.ckHeatflow )
				if ( BoundaryElement.IsInsulationFineMeshModel (true) )
					this.ckHeatflow.Checked = false;
			this.DocumentChanged ();
		}

		/// <summary>
		/// The private method called to update the label preview 
		/// </summary>
		private void DocumentChanged ()
		{
			if ( this.mDoEvents )
				return;

			mDoEvents = true;

			try
			{
				// Update our local wProps object, then generate a new label preview
				if ( this.wProps != null )
				{
					// wProps stays null until SetValuesToDialog runs, so check events fired while
					// it fills the controls produce no preview.
					this.GetValuesFromDialog (this.wProps);
					// Preview uses fixed sample values so the label shows the chosen fields
					// without a real boundary.
					this.lblSymbol.Text = this.wProps.CreateLettering (9, 0, 20.0, 0.13, -99.33);
				}
			}
			catch
			{
			}
			finally
			{
				// Reset in finally so a failing preview cannot leave later updates blocked.
				mDoEvents = false;
			}
		}
	}
}
