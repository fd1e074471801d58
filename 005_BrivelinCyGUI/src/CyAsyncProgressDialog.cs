/*
 * Shows a fixed progress window with an overall bar and a current bar, each with a label, and a
 * cancel button. The owner calls StatusTick repeatedly, and each call copies the provider's shared
 * progress values and texts into the controls. The window closes once the reported state is no
 * longer Occupied. Cancelling or closing the window sets the shared Aborted flag so the worker can
 * stop. ShowBothBars hides the current bar and its label and shrinks the window by the height
 * measured at construction.
 */
using System;
using System.Windows.Forms;
using Brivelin.PrilaZo.Threading;

namespace Brivelin.CyGUI
{
	public class CyAsyncProgressDialog : System.Windows.Forms.Form
	{
		#region Private members
		private Infragistics.Win.Misc.UltraButton	cgCancelButton;
		private System.Windows.Forms.ProgressBar	cgCurrentProgressView;
		private System.Windows.Forms.ProgressBar	cgOverallProgressView;
		private System.Windows.Forms.Label			cgOverallTextView;
		private System.Windows.Forms.Label			cgCurrentTextView;
		private System.ComponentModel.IContainer	components;
		private IProgressDataProvider				progressDataProvider;
		private bool								showBothBars	=	true;
		private int									fullHeight;
		private int									currentBarHeight;
		#endregion
		/// <summary>
		/// Stores the layout metrics so that ShowBothBars sets the height from the designer size.
		/// </summary>
		public CyAsyncProgressDialog()
		{
			
			InitializeComponent();
			StoreLayoutMetrics();
		}
		public CyAsyncProgressDialog(IProgressDataProvider progressDataProvider)
		{
			
			InitializeComponent();
			// Metrics are taken before UpdateLayout changes Height, so fullHeight holds the
			// designer height.
			StoreLayoutMetrics();
			this.progressDataProvider = progressDataProvider;
			UpdateLayout();
		}
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}
	
		#region Public Methods
		public void StatusTick(StatusTickEventArgs args)
		{
			// Any state other than Occupied closes the dialog.
			if (args.State != ThreadBaseState.Occupied)
				Close();

			if (progressDataProvider != null)
			{
				SharedProgressData	cgsharedtdata	=	progressDataProvider.ProgressData;
			
				// Each value must lie within the bar's Minimum and Maximum, or the ProgressBar
				// setter throws.
				this.cgOverallProgressView.Value	=	cgsharedtdata.OverallProgress;
				this.cgOverallTextView.Text			=	cgsharedtdata.OverallText;
			
				this.cgCurrentProgressView.Value	=	cgsharedtdata.CurrentProgress;
				this.cgCurrentTextView.Text			=	cgsharedtdata.CurrentText;
			}
		}
		#endregion

		#region Public Properties
		public bool ShowBothBars
		{
			set 
			{ 
				this.showBothBars = value;
				UpdateLayout();
			}
		}
		#endregion

		#region Event Handlers

		private void cgCancelButton_Click( object sender, System.EventArgs e )
		{
			if (progressDataProvider != null)
				progressDataProvider.ProgressData.Aborted	=	true;
			
			Close();
		}

		private void CyAsyncProgressDialog_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			// This also runs when StatusTick or the cancel button calls Close, so Aborted is set
			// on every close while a provider exists.
			if (progressDataProvider != null)
				progressDataProvider.ProgressData.Aborted = true;
		}

		#endregion

		#region Private Methods
      
		private void UpdateLayout()
		{
			cgCurrentTextView.Visible = showBothBars;
			cgCurrentProgressView.Visible = showBothBars;

			if (showBothBars)
				this.Height = fullHeight;
			else
				this.Height = fullHeight - currentBarHeight;
		}

		private void StoreLayoutMetrics()
		{
			fullHeight = this.Height;
			// For example, if the overall bar ends at 60 and the current bar ends at 100, hiding
			// the current bar removes 40 pixels.
			currentBarHeight = cgCurrentProgressView.Bottom - cgOverallProgressView.Bottom;
		}
		#endregion

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager	resources = new System.ComponentModel.ComponentResourceManager(typeof(CyAsyncProgressDialog));
			this.cgCancelButton = new Infragistics.Win.Misc.UltraButton();
			this.cgOverallTextView = new System.Windows.Forms.Label();
			this.cgOverallProgressView = new System.Windows.Forms.ProgressBar();
			this.cgCurrentProgressView = new System.Windows.Forms.ProgressBar();
			this.cgCurrentTextView = new System.Windows.Forms.Label();
			this.SuspendLayout();
			// 
			// cgCancelButton
			// 
			resources.ApplyResources(this.cgCancelButton, "cgCancelButton");
			this.cgCancelButton.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsVistaButton;
			this.cgCancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.cgCancelButton.Name = "cgCancelButton";
			this.cgCancelButton.Click += new System.EventHandler(this.cgCancelButton_Click);
			// 
			// cgOverallTextView
			// 
			resources.ApplyResources(this.cgOverallTextView, "cgOverallTextView");
			this.cgOverallTextView.Name = "cgOverallTextView";
			// 
			// cgOverallProgressView
			// 
			resources.ApplyResources(this.cgOverallProgressView, "cgOverallProgressView");
			this.cgOverallProgressView.Name = "cgOverallProgressView";
			// 
			// cgCurrentProgressView
			// 
			resources.ApplyResources(this.cgCurrentProgressView, "cgCurrentProgressView");
			this.cgCurrentProgressView.Name = "cgCurrentProgressView";
			// 
			// cgCurrentTextView
			// 
			resources.ApplyResources(this.cgCurrentTextView, "cgCurrentTextView");
			this.cgCurrentTextView.Name = "cgCurrentTextView";
			// 
			// CyAsyncProgressDialog
			// 
			resources.ApplyResources(this, "$this");
			this.ControlBox = false;
			this.Controls.Add(this.cgCurrentTextView);
			this.Controls.Add(this.cgCancelButton);
			this.Controls.Add(this.cgOverallTextView);
			this.Controls.Add(this.cgOverallProgressView);
			this.Controls.Add(this.cgCurrentProgressView);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
			this.MaximizeBox = false;
			this.Name = "CyAsyncProgressDialog";
			this.Closing += new System.ComponentModel.CancelEventHandler(this.CyAsyncProgressDialog_Closing);
			this.ResumeLayout(false);

		}
		#endregion
	}
}
