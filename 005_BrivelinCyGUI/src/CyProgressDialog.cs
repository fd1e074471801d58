#region Using directives

using System;
using System.ComponentModel;
using System.Windows.Forms;
using Infragistics.Win.Misc;

using Brivelin.PrilaZo.Threading;

#endregion

namespace Brivelin.CyGUI
{
	/// <summary>
	/// Shows a progress dialog.
	/// 
	/// The progress can either be asynchronous or in many subprocesses. When running a
	/// standard counting process in a subprocess go about it as:
	/// for (int i = 0; i < SubMaximum; i++)
	/// {
	///   ... Do work
	///   UpdateProgress(); // replace this with SubValue++ if there are no intermediate calls
	///                     // to the sub progress value
	///   if (!subCont) break;
	/// }
	/// 
	/// When showing an asynchronous progress use a code scheme like the following:
	/// while (true)
	/// {
	///   System.Threading.Thread.Sleep(10);
	///   progress.UpdateAsyncProgress();
	///   if (someVariableSaysTheJobIsComplete) break;
	/// }
	/// </summary>
	public class CyProgressDialog : Form
	{
		#region Buttons and controls
        private Infragistics.Win.Misc.UltraButton btnCancel;
        private System.ComponentModel.IContainer components;
		private ProgressBar barSub;
		private ProgressBar barOverall;
		private Label lblOverall;
		private Label lblSub;
		#endregion

		#region Internal variables / references
		/// <summary>
		/// Shared progress for asyncronous processes
		/// </summary>
		private SharedProgressData sharedData;
		private readonly ThreadSink threadSink = null;
		private readonly bool abortThread;

		private int formHeight;
		private int overallDisp;
        private int suboverallDisp;
		private bool showSub = true;
		#endregion

		#region Constructor
		/// <summary>
		/// Standard constructor
		/// </summary>
        public CyProgressDialog()
        {
			InitializeComponent();
			InitializeSizeData();
			OnShowSubChanged();
        }

		/// <summary>
		/// Constructor that takes references to thread and thread sink for aborting.
		/// </summary>
		public CyProgressDialog(ThreadSink threadSink)
		{
			InitializeComponent();
			InitializeSizeData();

			// Reference to thread and threadsink
			this.threadSink = threadSink;

			this.abortThread = true;

			OnShowSubChanged();
		}
		#endregion

		#region Public events
		/// <summary>
		/// Occures after the user clicks on the abort button.
		/// </summary>
        [Description("Occures after the user clicks on the abort button.")]
        public event System.EventHandler CancelClicked;
		#endregion

		#region IDisposable member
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
		#endregion

		#region Public functions
		/// <summary>
		/// Updates the overall progress bar.
		/// </summary>
		/// <param name="resetSub">Sets whether the sub progress bar should be reset</param>
		/// <returns>The current overall progress value.</returns>
		public int UpdateOverallProgress(bool resetSub)
		{
            // Pumps pending window messages so the dialog repaints and the Cancel click is handled
            // while the caller loops on the UI thread.
            Application.DoEvents();

			// When only the sub bar is shown, the sub bar is also advanced; its return value is
			// discarded.
			if (!this.barOverall.Visible) // If we aren't using overall progress
			{// Update the sub progress instead
				int retVal = this.UpdateProgress();
			}

			if (resetSub)
			{
				this.barSub.Value = 0;
			}
			#region Update overall progress
			// The value is clamped at Maximum because ProgressBar throws when Value goes past
			// Maximum. For example, with Maximum 5 and Value 5, the call leaves the value at 5 and
			// returns 5.
			if (this.barOverall.Value < this.barOverall.Maximum)
			{
				this.barOverall.Value++;
				return this.barOverall.Value;
			}
			else
			{
				return this.barOverall.Value;
			}
			#endregion
		}

		/// <summary>
		/// Updates the progress from the data in the shared data class.
		/// </summary>
        public void UpdateAsyncProgress()
        {
            // Without Data this call does nothing. The shared values are assigned directly, so
            // they must stay within each bar's range.
            if (this.sharedData != null)
            {
                this.barSub.Value = sharedData.CurrentProgress;
                this.barOverall.Value = sharedData.OverallProgress;
            }
        }

		/// <summary>
		/// Updates the sub progress bar.
		/// </summary>
		/// <returns>The current sub progress value</returns>
		public int UpdateProgress()
		{
			Application.DoEvents();

			// Update the sub progress bar
			if (this.barSub.Value < this.SubMaximum)
			{
				this.barSub.Value++;
				return this.barSub.Value;
			}
			else
			{
				return this.SubMaximum;
			}
		}

		/// <summary>
		/// Overrides Form.show(IWin32Window) to set the owner
		/// </summary>
		/// <param name="owner">The owner of the shown dialog</param>
		public void Show(IWin32Window owner)
		{
			// Only a Form owner is kept; any other IWin32Window gives a null Owner.
			this.Owner = owner as Form;
			this.Show();
		}
		#endregion

		#region Public properties
		/// <summary>
		/// Gets / Sets the maximum value of the sub progress bar.
		/// </summary>
		public int SubMaximum
		{
            get { return this.barSub.Maximum; }
			set { this.barSub.Maximum = value; }
		}

		/// <summary>
		/// Gets / Sets the maximum value of the overall progress bar.
		/// </summary>
		public int OverallMaximum
		{
			get { return this.barOverall.Maximum; }
			set { this.barOverall.Maximum = value; }
		}

		/// <summary>
		/// Gets / Sets the value of the sub progress bar.
		/// </summary>
		public int SubValue
		{
            get { return this.barSub.Value; }
			set
			{
				// Values above Maximum are ignored without error; values below the bar's Minimum
				// are not checked.
				if (value <= this.barSub.Maximum)
				{// Only update if within bounds
					this.barSub.Value = value;
				}
				Application.DoEvents();
			}
		}

		/// <summary>
		/// Gets / Sets the value of the overall progress bar.
		/// </summary>
		public int OverallValue
		{
			get { return this.barOverall.Value; }
			set
			{
				if (value <= this.barOverall.Maximum)
				{
					this.barOverall.Value = value;
				}
				Application.DoEvents();
			}
		}

		/// <summary>
		/// Gets / Sets the text shown in the overall header.
		/// </summary>
		public string OverallText
		{
			get { return this.lblOverall.Text; }
			set
			{
                this.lblOverall.Text = value;
				Application.DoEvents();
			}
		}

		/// <summary>
		/// Gets / Sets the text shown under the head "Progress"
		/// </summary>
		public string SubText
		{
			get { return this.lblSub.Text; }
			set
			{
				this.lblSub.Text = value;
				Application.DoEvents();
			}
		}

        /// <summary>
		/// Sets whether the overall progress bar should be shown. If true the dialog will
		/// contain two bars with two header labels.
		/// </summary>
		/// <param name="value">Whether to show the dialog</param>
		public bool ShowBothBars
		{
			set
			{
                this.showSub = value;
				this.OnShowSubChanged();
			}
		}

		/// <summary>
		/// Sets the shared data class that can be used for a worker thread.
		/// </summary>
		public SharedProgressData Data
		{
			set { this.sharedData = value; }
		}
		#endregion

		#region Event handlers
		/// <summary>
		/// Cancel click event handler
		/// </summary>
		private void btnCancel_Click(object sender, System.EventArgs e)
		{
			// The worker is aborted only when the dialog was built with a ThreadSink. The abort
			// happens before CancelClicked subscribers are told.
			if (this.abortThread && this.threadSink != null)
			{
				this.threadSink.Abort(0);
			}

            if (this.CancelClicked != null)
            {
                this.CancelClicked(sender, e);
            }

			this.Close();
		}

		/// <summary>
		/// Called when the dialog closes
		/// </summary>
		private void CyProgressDialog_Closing(object sender, CancelEventArgs e)
		{
			// Closing also aborts the sink, whether or not Cancel was clicked. A Cancel click
			// therefore reaches Abort twice: once in the click handler and again on close.
			if (this.threadSink != null)
			{
				this.threadSink.Abort(0);
			}
		}
		#endregion

		#region Internal implementation
		/// <summary>
		/// The heights below are taken off formHeight, the designed full height. For example, with
		/// the sub bar hidden and no Cancel button, both overallDisp and suboverallDisp are
		/// removed.
		/// </summary>
		private void OnShowSubChanged()
		{
			this.lblSub.Visible = this.showSub;
			this.barSub.Visible = this.showSub;
			// The Cancel button is shown only for dialogs built with a ThreadSink. The default
			// constructor leaves abortThread false.
			this.btnCancel.Visible = this.abortThread;
			if (this.showSub)
			{
				if (this.abortThread)
				{
					this.Height = this.formHeight;
				}
				else
				{
                    this.Height = this.formHeight - this.suboverallDisp;
				}
			}
			else
			{
				if (this.abortThread)
				{
					this.Height = this.formHeight - this.overallDisp;
				}
				else
				{
					this.Height = this.formHeight - this.overallDisp - this.suboverallDisp;
				}
			}
		}

		/// <summary>
		/// This must run after InitializeComponent and before any height change, because the
		/// measurements come from the designed layout.
		/// </summary>
		private void InitializeSizeData()
		{
			this.formHeight = this.Height;
			// Vertical space from the overall bar to the sub bar, removed when the sub part is
			// hidden.
			this.overallDisp = this.barSub.Bottom - this.barOverall.Bottom;
            // Vertical space from the sub bar to the Cancel button, removed when there is no
            // Cancel button.
            this.suboverallDisp = this.btnCancel.Bottom - this.barSub.Bottom;
		}
		#endregion

		/// <summary>		
		/// Required method for Designer support
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CyProgressDialog));
			this.btnCancel = new Infragistics.Win.Misc.UltraButton();
			this.lblOverall = new System.Windows.Forms.Label();
			this.barOverall = new System.Windows.Forms.ProgressBar();
			this.barSub = new System.Windows.Forms.ProgressBar();
			this.lblSub = new System.Windows.Forms.Label();
			this.SuspendLayout();
			// 
			// btnCancel
			// 
			resources.ApplyResources(this.btnCancel, "btnCancel");
			this.btnCancel.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2003ToolbarButton;
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
			// 
			// lblOverall
			// 
			resources.ApplyResources(this.lblOverall, "lblOverall");
			this.lblOverall.Name = "lblOverall";
			// 
			// barOverall
			// 
			resources.ApplyResources(this.barOverall, "barOverall");
			this.barOverall.Name = "barOverall";
			// 
			// barSub
			// 
			resources.ApplyResources(this.barSub, "barSub");
			this.barSub.Name = "barSub";
			// 
			// lblSub
			// 
			resources.ApplyResources(this.lblSub, "lblSub");
			this.lblSub.Name = "lblSub";
			// 
			// CyProgressDialog
			// 
			resources.ApplyResources(this, "$this");
			this.ControlBox = false;
			this.Controls.Add(this.lblSub);
			this.Controls.Add(this.btnCancel);
			this.Controls.Add(this.lblOverall);
			this.Controls.Add(this.barOverall);
			this.Controls.Add(this.barSub);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "CyProgressDialog";
			this.ShowInTaskbar = false;
			this.Closing += new System.ComponentModel.CancelEventHandler(this.CyProgressDialog_Closing);
			this.ResumeLayout(false);
		}

	}
}
