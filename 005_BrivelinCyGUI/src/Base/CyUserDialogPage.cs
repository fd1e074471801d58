/*
 * A dialog page that handles its own base init and finish events. Init calls
 * UpdateDialogData(false). Before an OK finish it may cancel on failed validation, and after an OK
 * finish it calls UpdateDialogData(true) when the data changed. It also exposes pre-initialization
 * state.
 */
using System.Windows.Forms;
using System.Windows.Forms.Design;
using Brivelin.CyGUI;
using Brivelin.PrilaZo;

using System.ComponentModel;

namespace Brivelin.CyGUI.Base
{
	[ToolboxItem(false)]
	[Designer(typeof(ControlDesigner))]
	public class CyUserDialogPage : CyDialogPage, ISupportPreInitialize
	{
		protected bool preInitialized;
		protected System.Drawing.Size preInitSize;
		protected string preInitText;

		public CyUserDialogPage()
		{
			// The handlers are attached here and detached in Dispose, so subclasses override the
			// virtual On methods rather than resubscribing.
			base.InitDialogPage += new CyInitDialogEventHandler(this.OnInitDialogPage);
			base.FinishingDialogPage += new CyFinishDialogEventHandler(this.OnFinishingDialogPage);
			base.FinishedDialogPage += new CyFinishDialogEventHandler(this.OnFinishedDialogPage);
		}

		protected virtual void OnInitDialogPage(object sender, CyInitDialogEventArgs e)
		{
			this.UpdateDialogData(false);
		}

		protected virtual void OnFinishingDialogPage(object sender, CyFinishDialogEventArgs e) 
		{
			// Non-OK results return early and leave e.Cancel unchanged.
			if (e.Result != DialogResult.OK)
			{
				return;
			}
			base.OnDialogPageMayChanged(sender, e);
			// A page with no Data never cancels.
			if (this.Data != null && !this.Data.Validated)
			{
				e.Cancel = true;
			}
		}

		protected virtual void OnFinishedDialogPage(object sender, CyFinishDialogEventArgs e)
		{
			if (e.Result == DialogResult.OK)
			{
				// This is skipped while an update is already under way; Changed is cleared
				// afterwards so a later finish doesn't write again.
				if (this.Data != null && !this.updatingDialogData)
				{
					if (this.Data.Changed)
					{
						UpdateDialogDataResult result = this.UpdateDialogData(true);
						this.Data.Changed = false;
					}
				}
			}
		}

		protected override void Dispose(bool disposing)
		{
			base.Dispose(disposing);
			base.InitDialogPage -= new CyInitDialogEventHandler(this.OnInitDialogPage);
			base.FinishingDialogPage -= new CyFinishDialogEventHandler(this.OnFinishingDialogPage);
			base.FinishedDialogPage -= new CyFinishDialogEventHandler(this.OnFinishedDialogPage);
		}

		public bool PreInitialized
		{
			get { return this.preInitialized; }
		}

		public System.Drawing.Size PreInitSize
		{
			get { return this.preInitSize; }
		}

		public string PreInitText
		{
			get { return this.preInitText; }
		}

		public virtual void PostInitialize()
		{
			// Only the flag is reset; PreInitSize and PreInitText keep their values.
			this.preInitialized = false;
		}
	}
}
