using System;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;

namespace Brivelin.CyApp
{
	/// <summary>
	/// The about box of Help: the about page of the version resources (logo, caption, links).
	/// </summary>
	internal class AboutBoxData : CyDialogData
	{
		public override Type DialogType
		{
			get { return typeof(AboutBox); }
		}

		public override string DialogTitle
		{
			get { return VersionResources.AboutDialogCaption; }
		}

		public override void CopyValuesTo(CyDialogData destination)
		{
		}

		public override object Clone()
		{
			return new AboutBoxData();
		}
	}

	/// <summary>
	/// Shows the about page: logo and icon, the caption, the home page and mail links and the
	/// program's version.
	/// </summary>
	internal class AboutBox : CyDialog
	{
		public AboutBox()
		{
			Text = VersionResources.AboutDialogCaption;
			FlowLayoutPanel page = new FlowLayoutPanel();
			page.Dock = DockStyle.Fill;
			page.FlowDirection = FlowDirection.TopDown;
			page.Padding = new Padding(12);
			if (VersionResources.AboutPageLogo != null)
				page.Controls.Add(new PictureBox { Image = VersionResources.AboutPageLogo, SizeMode = PictureBoxSizeMode.AutoSize });
			foreach (string line in new string[] { VersionResources.AboutPageCaption, VersionResources.AboutPageHomepageLink,
				VersionResources.AboutPageMailToLink, typeof(AboutBox).Assembly.GetName().Version.ToString() })
			{
				if (!string.IsNullOrEmpty(line))
					page.Controls.Add(new Label { Text = line, AutoSize = true });
			}
			Controls.Add(page);
			page.BringToFront();
		}
	}
}
