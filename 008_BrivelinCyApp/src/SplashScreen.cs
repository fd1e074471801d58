using System.Drawing;
using System.Windows.Forms;
using Brivelin.PrilaZo;

namespace Brivelin.CyApp
{
	/// <summary>
	/// The start picture (VersionResources.Splash) shown from the start of Main until the main
	/// window's first layout closes it.
	/// </summary>
	internal sealed class SplashScreen
	{
		private static Form s_splashForm;

		private SplashScreen()
		{
		}

		/// <summary>
		/// The open splash window, or null when none is shown.
		/// </summary>
		public static Form SplashForm
		{
			get { return s_splashForm; }
		}

		public static void ShowSplashScreen()
		{
			if (s_splashForm != null)
				return;

			Image splash = VersionResources.Splash;
			Form form = new Form();
			form.FormBorderStyle = FormBorderStyle.None;
			form.StartPosition = FormStartPosition.CenterScreen;
			form.ShowInTaskbar = false;
			form.TopMost = true;
			form.Text = VersionResources.Caption;
			if (splash != null)
			{
				form.BackgroundImage = splash;
				form.BackgroundImageLayout = ImageLayout.Stretch;
				form.ClientSize = splash.Size;
			}
			s_splashForm = form;
			form.Show();
			form.Update();
		}

		public static void CloseForm()
		{
			Form form = s_splashForm;
			s_splashForm = null;
			if (form != null)
			{
				form.Close();
				form.Dispose();
			}
		}
	}
}
